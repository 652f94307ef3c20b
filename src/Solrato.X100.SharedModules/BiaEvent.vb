''' <summary>
''' Holds one hundred integer event codes, 10 through 109, each a Public Const, plus the string
''' constant EVENT_PREFIX, "F". Being a Module, its members can be used without qualifying them by
''' the module name. The values run without a gap, so a new code would take 110, and the next value
''' after the last. Many come as _START and _READY pairs, and INJECT and EXTINJ also have a _STOP.
''' The entries named EV_NotUsed, EV_NotUsed2, Ev_NotUsed3 and EV_NotUsed4 still hold 21, 73, 75 and
''' 76, which keeps the sequence unbroken. VB ignores case, so the Ev_ spelling refers to the same
''' kind of name as EV_.
''' </summary>
Public Module BiaEvent
    Public Const EVENT_PREFIX As String = "F"

    Public Const EV_TIMESTAMP As Integer = 10
    Public Const EV_DM_MULTI As Integer = 11
    Public Const EV_DM_SINGLE As Integer = 12
    Public Const EV_TEMPERATURE As Integer = 13
    Public Const EV_SETTEMP As Integer = 14
    Public Const EV_TEMP_OFF As Integer = 15
    Public Const EV_TEMP_STABLE As Integer = 16
    Public Const EV_TEMP_UNSTABLE As Integer = 17
    Public Const EV_DATACOLLECTION As Integer = 18
    Public Const EV_DATAREDUCTION As Integer = 19
    Public Const EV_DATAQUALITY As Integer = 20
    Public Const EV_NotUsed As Integer = 21
    Public Const EV_EXITCODE As Integer = 22
    Public Const EV_ERROR As Integer = 23
    Public Const EV_ABORTED As Integer = 24
    Public Const EV_TERMINATED As Integer = 25
    Public Const EV_CONNECTIONLOST As Integer = 26
    Public Const EV_FLOWPATH As Integer = 27
    Public Const EV_FLOW As Integer = 28
    Public Const EV_START As Integer = 29
    Public Const EV_READY As Integer = 30
    Public Const EV_FLOWFILL_START As Integer = 31
    Public Const EV_FLOWFILL_READY As Integer = 32
    Public Const EV_INJECT_START As Integer = 33
    Public Const EV_INJECT_READY As Integer = 34
    Public Const EV_INJECT_STOP As Integer = 35
    Public Const EV_FRACTION_READY As Integer = 36
    Public Const EV_DISSOC_READY As Integer = 37
    Public Const EV_TRANSFER_START As Integer = 38
    Public Const EV_TRANSFER_READY As Integer = 39
    Public Const EV_MIX_START As Integer = 40
    Public Const EV_MIX_READY As Integer = 41
    Public Const EV_DILUTE_START As Integer = 42
    Public Const EV_DILUTE_READY As Integer = 43
    Public Const EV_LOADLOOP_START As Integer = 44
    Public Const EV_LOADLOOP_READY As Integer = 45
    Public Const EV_ACC_VOLUME As Integer = 46
    Public Const EV_COMPRESSOR_START As Integer = 47
    Public Const EV_COMPRESSOR_READY As Integer = 48
    Public Const EV_WASHN_START As Integer = 49
    Public Const EV_WASHN_READY As Integer = 50
    Public Const EV_WASHR_START As Integer = 51
    Public Const EV_WASHR_READY As Integer = 52
    Public Const EV_INFO As Integer = 53
    Public Const EV_WASHI_START As Integer = 54
    Public Const EV_WASHI_READY As Integer = 55
    Public Const EV_RECOVER_START As Integer = 56
    Public Const EV_RECOVER_READY As Integer = 57
    Public Const EV_WASH_START As Integer = 58
    Public Const EV_WASH_READY As Integer = 59
    Public Const EV_RACK1 As Integer = 60
    Public Const EV_RACK2 As Integer = 61
    Public Const EV_EXTINJ_START As Integer = 62
    Public Const EV_EXTINJ_STOP As Integer = 63
    Public Const EV_EXTINJ_READY As Integer = 64
    Public Const EV_IM_EXTERNAL As Integer = 65
    Public Const EV_PRESSURE As Integer = 66
    Public Const EV_DETECTION As Integer = 67
    Public Const EV_RACKR As Integer = 68
    Public Const EV_BIFODIL_START As Integer = 69
    Public Const EV_BIFODIL_READY As Integer = 70
    Public Const EV_QDILMIX_START As Integer = 71
    Public Const EV_QDILMIX_READY As Integer = 72

    Public Const EV_NotUsed2 As Integer = 73
    Public Const EV_DETECTIONSPOT As Integer = 74

    Public Const Ev_NotUsed3 As Integer = 75
    Public Const EV_NotUsed4 As Integer = 76

    Public Const EV_PREDIP As Integer = 77
    Public Const EV_BB_WASH_START As Integer = 78
    Public Const EV_BB_WASH_READY As Integer = 79
    Public Const EV_WASHPOS_START As Integer = 80
    Public Const EV_WASHPOS_READY As Integer = 81
    Public Const EV_DEBUG As Integer = 82
    Public Const EV_POSTDIP As Integer = 83
    Public Const EV_INJID As Integer = 84
    Public Const EV_RACKTEMP As Integer = 85
    Public Const EV_STATUSMSG As Integer = 86
    Public Const EV_DEGASSER_ON As Integer = 87
    Public Const EV_DEGASSER_OFF As Integer = 88
    Public Const EV_DEGASSER_ERROR As Integer = 89
    Public Const EV_IFC_DEGASSER_ON As Integer = 90
    Public Const EV_IFC_DEGASSER_OFF As Integer = 91
    Public Const EV_IFC_DEGASSER_ERROR As Integer = 92
    Public Const EV_USE_BUFFER As Integer = 93
    Public Const EV_RACKTEMP_ACTUAL As Integer = 94
    Public Const EV_IFTHEN As Integer = 95
    Public Const EV_AIMFOR_PRECONC_TOOLOW As Integer = 96
    Public Const EV_AIMFOR_PRECONC_TOOHIGH As Integer = 97
    Public Const EV_AIMFOR_PRECONC_VALID As Integer = 98
    Public Const EV_AIMFOR_REACHED As Integer = 99
    Public Const EV_AIMFOR_OUTOFLIGAND As Integer = 100
    Public Const EV_AIMFOR_MAXNOPULSES As Integer = 101
    Public Const EV_AIMFOR_RESPONSEDECREASE As Integer = 102
    Public Const EV_AIMFOR_VOLUMETOOLOW As Integer = 103
    Public Const EV_WARNING As Integer = 104
    Public Const EV_INCUBATION_START As Integer = 105
    Public Const EV_INCUBATION_READY As Integer = 106
    Public Const EV_SEQ_INJ_START As Integer = 107
    Public Const EV_SEQ_INJ_READY As Integer = 108
    Public Const EV_POS_MOVEMENT As Integer = 109
End Module

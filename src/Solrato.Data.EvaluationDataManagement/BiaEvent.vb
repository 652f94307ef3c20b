Imports Solrato.Data.DataManagementBase

''' <summary>
''' The instrument's event codes as plain constants. Module members are shared and can be used
''' without the module name wherever the namespace is imported. The trailing comments give the
''' instrument's own identifier for each code.
''' </summary>
Public Module BiaEvent
	''' <summary>
	''' A separate string constant; it is not part of any numeric code.
	''' </summary>
	Public Const EVENT_PREFIX As String = "F"

	''' <summary>
	''' Every value is given explicitly, so the order in this file does not matter. Each number
	''' must stay as it is to match codes already recorded, and codes marked obsolete keep their
	''' numbers.
	''' </summary>
	Public Const EV_TIMESTAMP As Integer = 10	' E_TIMESTAMP,		/* obsolete */
	Public Const EV_DM_MULTI As Integer = 11	' E_SEQ_DM_MULTI,	/* DM multicycle (temp., flow, rack, fc) */
	Public Const EV_DM_SINGLE As Integer = 12	' E_SEQ_DM_SINGLE,	/* DM single-cycle (flow, rate) */
	Public Const EV_TEMPERATURE As Integer = 13	' E_TEMPERATURE,	/* obsolete */
	Public Const EV_SETTEMP As Integer = 14	' E_SETTEMP,		/* obsolete */
	Public Const EV_TEMP_OFF As Integer = 15	' E_TEMP_OFF,		/* obsolete */
	Public Const EV_TEMP_STABLE As Integer = 16	' E_TEMP_STABLE,	/* obsolete */
	Public Const EV_TEMP_UNSTABLE As Integer = 17	' E_TEMP_UNSTABLE,	/* obsolete */
	Public Const EV_DATACOLLECTION As Integer = 18	' E_DATACOLLECTION,	/* data collection start/stop/ready */
	Public Const EV_DATAREDUCTION As Integer = 19	' E_DATAREDUCTION,	/* DRM reduction start/stop/ready */
	Public Const EV_DATAQUALITY As Integer = 20	' E_DATAQUALITY,	/* DRM reduction start/stop/ready */

	''' <summary>
	''' Codes 21, 73, 75 and 76 keep placeholder names so their numbers stay taken. Reusing one
	''' would give old recorded events a new meaning.
	''' </summary>
	Public Const EV_NotUsed As Integer = 21	' E_ACCOUNTING,		/* BCMmod */
	Public Const EV_EXITCODE As Integer = 22	' E_EXITCODE,		/* exit code of method */
	Public Const EV_ERROR As Integer = 23	' E_ERROR,			/* error run blocked */
	Public Const EV_ABORTED As Integer = 24	' E_ABORTED,		/* method aborted (GUI) */
	Public Const EV_TERMINATED As Integer = 25	' E_TERMINATED,		/* method terminated with error */
	Public Const EV_CONNECTIONLOST As Integer = 26	' E_CONNECTIONLOST,	/* comm lost */

	Public Const EV_FLOWPATH As Integer = 27	' E_FLOWPATH,		/* general flow path event */
	Public Const EV_FLOW As Integer = 28	' E_FLOW,			/* special flow event of flowpath */
	''' <summary>
	''' Most flow steps come as START and READY pairs with consecutive numbers, START first.
	''' </summary>
	Public Const EV_START As Integer = 29	' E_START,			/* special flow event: start */
	Public Const EV_READY As Integer = 30	' E_READY,			/* special flow event: ready */

	Public Const EV_FLOWFILL_START As Integer = 31	' E_FLOWFILL_START,	/* special flow event: filling injector */
	Public Const EV_FLOWFILL_READY As Integer = 32	' E_FLOWFILL_READY,	/* special flow event: end of filling */

	Public Const EV_INJECT_START As Integer = 33	' E_INJECT_START,	/* special flow event: start of injection */
	Public Const EV_INJECT_READY As Integer = 34	' E_INJECT_READY,	/* special flow event: end of injection */
	''' <summary>
	''' Injection has a third code besides START and READY, so an injection can end with either
	''' READY or STOP.
	''' </summary>
	Public Const EV_INJECT_STOP As Integer = 35	' E_INJECT_STOP,	/* special flow event: injection S aborted */

	Public Const EV_FRACTION_READY As Integer = 36	' E_FRACTION_READY,	/* special flow event: fraction collection*/
	Public Const EV_DISSOC_READY As Integer = 37	' E_DISSOC_READY,	/* special flow event: ready */

	Public Const EV_TRANSFER_START As Integer = 38	' E_TRANSFER_START,	/* special flow event: start sample transfer */
	Public Const EV_TRANSFER_READY As Integer = 39	' E_TRANSFER_READY,	/* special flow event: sample transfer */

	Public Const EV_MIX_START As Integer = 40	' E_MIX_START,	/* special flow event: start mixing */
	Public Const EV_MIX_READY As Integer = 41	' E_MIX_READY,	/* special flow event: mixing done */

	Public Const EV_DILUTE_START As Integer = 42	' E_DILUTE_START,	/* special flow event: start buffer dilution */
	Public Const EV_DILUTE_READY As Integer = 43	' E_DILUTE_READY,	/* special flow event: buffer dilution */

	Public Const EV_LOADLOOP_START As Integer = 44	' E_LOADLOOP_START,	/* special flow event: loop filled */
	Public Const EV_LOADLOOP_READY As Integer = 45	' E_LOADLOOP_READY,	/* special flow event: used in RC2 */
	Public Const EV_ACC_VOLUME As Integer = 46	' E_ACC_VOLUME,		/* special flow event: accumulated injection volume, RC2 */

	Public Const EV_COMPRESSOR_START As Integer = 47	' E_COMPRESSOR_START,	/* special flow event: regeneration compressor */
	Public Const EV_COMPRESSOR_READY As Integer = 48	' E_COMPRESSOR_READY,	/* special flow event: regeneration compressor */

	Public Const EV_WASHN_START As Integer = 49	' E_WASHN_START,	/* special flow event: start washing needle */
	Public Const EV_WASHN_READY As Integer = 50	' E_WASHN_READY,	/* special flow event: start washing needle */

	Public Const EV_WASHR_START As Integer = 51	' E_WASHR_START,	/* special flow event: start washing regen needle */
	Public Const EV_WASHR_READY As Integer = 52	' E_WASHR_READY,	/* special flow event: end washing regen needle */

	Public Const EV_INFO As Integer = 53	' E_INFO,			/* one-time info write outs */
	Public Const EV_WASHI_START As Integer = 54	' E_WASHI_START,	/* special flow event: start washing IFC needle */
	Public Const EV_WASHI_READY As Integer = 55	' E_WASHI_READY,	/* special flow event: end washing IFC needle */
	Public Const EV_RECOVER_START As Integer = 56	' E_RECOVER_START,	/* special flow event: start sample recovery */
	Public Const EV_RECOVER_READY As Integer = 57	' E_RECOVER_READY,	/* special flow event: end sample recovery */

	Public Const EV_WASH_START As Integer = 58	' E_WASH_START,	 /* special flow event: start washing */
	Public Const EV_WASH_READY As Integer = 59	' E_WASH_READY,	 /* special flow event: washing done */
	Public Const EV_RACK1 As Integer = 60	' E_RACK1,		 /* Instrument rack 1 event */
	Public Const EV_RACK2 As Integer = 61	' E_RACK2,		 /* Instrument rack 2 event */
	Public Const EV_EXTINJ_START As Integer = 62	' E_EXTINJ_START, /* special flow event: inj start ext inj-valve */
	Public Const EV_EXTINJ_STOP As Integer = 63	' E_EXTINJ_STOP,  /* special flow event: end inj ext inj-valve */
	Public Const EV_EXTINJ_READY As Integer = 64	' E_EXTINJ_READY, /* special flow event: prepare ext inj-valve, RC2 */
	Public Const EV_IM_EXTERNAL As Integer = 65	' E_IM_EXTERNAL,  /* special flow event: external injection event  */
	Public Const EV_PRESSURE As Integer = 66	' E_PRESSURE,	 /* special flow event: pressure regulator to use */
	Public Const EV_DETECTION As Integer = 67	' E_DETECTION,	 /* Detection Event */
	Public Const EV_RACKR As Integer = 68	' E_RACKR,	 /* rack representation event */
	Public Const EV_BIFODIL_START As Integer = 69	' E_BIFODIL_START, /* special flow event: ready */
	Public Const EV_BIFODIL_READY As Integer = 70	' E_BIFODIL_READY, /* special flow event: ready */
	Public Const EV_QDILMIX_START As Integer = 71	' E_QDILMIX_START, /* special flow event: ready */
	Public Const EV_QDILMIX_READY As Integer = 72	' E_QDILMIX_READY, /* special flow event: ready */

	Public Const EV_NotUsed2 As Integer = 73	' E_UPDATE_SPOTS,   /* spot position and #ligand FC */
	Public Const EV_DETECTIONSPOT As Integer = 74	' E_DETECTIONSPOT, /*detection event + spot index*/
	''' <summary>
	''' Visual Basic names are not case sensitive, so a new constant spelled EV_NotUsed3 would
	''' clash with this one.
	''' </summary>
	Public Const Ev_NotUsed3 As Integer = 75	' E_BIFODILDILUDILU, /* Prep before flushing */
	Public Const EV_NotUsed4 As Integer = 76	' E_FLUSHFLOWPATH,   /* flushing flowpath */
	Public Const EV_PREDIP As Integer = 77	' E_PREDIP,	 /* command sent, syn: dip for regen, ligand pep extraction*/
	Public Const EV_BB_WASH_START As Integer = 78	' E_BB_WASH_START,  /* event of Big blue wash to come */
	Public Const EV_BB_WASH_READY As Integer = 79	' E_BB_WASH_READY,  /* event of end of Big blue wash */
	Public Const EV_WASHPOS_START As Integer = 80	' E_WASHPOS_START,  /* special flow event: start washing needle */
	Public Const EV_WASHPOS_READY As Integer = 81	' E_WASHPOS_READY,  /* special flow event: start washing needle */
	Public Const EV_DEBUG As Integer = 82	' E_DEBUG,	 /* debug info, only triggered with flag in bdata.ini file  */
	Public Const EV_POSTDIP As Integer = 83	' E_POSTDIP,	 /* command sent, syn: end of RECOVER for sample recovery  */
	Public Const EV_INJID As Integer = 84	' E_INJID,	 /* Unique Injection identifier for running methods in parallel */
	Public Const EV_RACKTEMP As Integer = 85   ' E_RACKTEMP,   /* Sample tray temperature in Biostation module */
	Public Const EV_STATUSMSG As Integer = 86   ' E_STATUSMSG, /* Status messages which are shown in Status bar during Running  */

	''' <summary>
	''' Degasser codes come as ON, OFF and ERROR triples: 87 to 89 for the first degasser and 90
	''' to 92 for IFC.
	''' </summary>
	Public Const EV_DEGASSER_ON As Integer = 87   ' E_DEGASSER_ON, 
	Public Const EV_DEGASSER_OFF As Integer = 88   ' E_DEGASSER_OFF,
	Public Const EV_DEGASSER_ERROR As Integer = 89   ' E_DEGASSER_ERROR,
	Public Const EV_IFC_DEGASSER_ON As Integer = 90   ' E_IFC_DEGASSER_ON,       /* degasser ifc on */
	Public Const EV_IFC_DEGASSER_OFF As Integer = 91   ' E_IFC_DEGASSER_OFF,       /* degasser ifc off */
	Public Const EV_IFC_DEGASSER_ERROR As Integer = 92   ' E_IFC_DEGASSER_ERROR,     /* degasser ifc timeout error */

	Public Const EV_USE_BUFFER As Integer = 93   ' E_USEBUFFER,	      /* Flag for not to use buffer with solvent delivery */
	Public Const EV_RACKTEMP_ACTUAL As Integer = 94   ' E_RACKTEMP_ACTUAL,   /* Sample tray actual temperature */
	Public Const EV_IFTHEN As Integer = 95   ' E_EV_IFTHEN,      /* event for condition to perform specified action */

	''' <summary>
	''' Codes 96 to 103 group the AimFor results; 104 is the general warning event.
	''' </summary>
	Public Const EV_AIMFOR_PRECONC_TOOLOW As Integer = 96   ' E_AIMFOR_PRECONC_TOOLOW  /* AimFor with precomcentration!! */
	Public Const EV_AIMFOR_PRECONC_TOOHIGH As Integer = 97   ' E_AIMFOR_PRECONC_TOOHIG  /* AimFor Precoc. calc value too high */
	Public Const EV_AIMFOR_PRECONC_VALID As Integer = 98   ' E_AIMFOR_PRECONC_VALID   /* AimFor Precoc. calc OK */
	Public Const EV_AIMFOR_REACHED As Integer = 99   ' E_AIMFOR_REACHED	      /* The change is reached */
	Public Const EV_AIMFOR_OUTOFLIGAND As Integer = 100  ' E_AIMFOR_OUTOFLIGAND    /* Out of Ligand on the chip */
	Public Const EV_AIMFOR_MAXNOPULSES As Integer = 101  ' E_AIMFOR_MAXNOPULSES    /* Max number of pulse exceeded */
	Public Const EV_AIMFOR_RESPONSEDECREASE As Integer = 102  ' E_AIMFOR_RESPONSEDECREASE  /* Loss in Ligand activity */
	Public Const EV_AIMFOR_VOLUMETOOLOW As Integer = 103  ' E_AIMFOR_VOLUMETOOLOW      /* requested if injection is too small volume */
	Public Const EV_WARNING As Integer = 104  ' E_WARNING,		 /* warning event triggered by e.g. AimFor*/

	Public Const EV_INCUBATION_START As Integer = 105  ' E_INCUBATION_START,   /* start of incubation event in BS. */
	Public Const EV_INCUBATION_READY As Integer = 106  ' E_INCUBATION_READY,   /* end of incubation event in BS.  */

	''' <summary>
	''' No constants exist for 107 to 109, so an event with such a code has no name here. A new
	''' constant for that range must not reuse 110 to 112.
	''' </summary>
	Public Const EV_VACUUMUNIT_ON As Integer = 110  ' E_VACUUMUNIT_ON,      /* VACUUM Unit added  */
	Public Const EV_VACUUMUNIT_OFF As Integer = 111  ' E_VACUUMUNIT_OFF,     /* end VACUUM Unit */
	Public Const EV_VACUUMUNIT_ERROR As Integer = 112 ' E_VACUUMUNIT_ERROR    /* error VACUUM Unit */


End Module

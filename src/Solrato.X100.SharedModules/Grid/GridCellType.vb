' Numbers each kind of grid cell explicitly from 0 to 11, so every name keeps its value even if
' the entries are reordered.
Namespace Grid
    Public Enum GridCellType
        textBoxCell = 0
        staticCell = 1
        comboBoxCell = 2
        checkBoxCell = 3
        numericUpDownCell = 4
        pushButtonCell = 5
        sortColumnHeaderCell = 6
        maskEditCell = 7
        formulaCell = 8
        richTextCell = 9
        controlCell = 10
        progressBarCell = 11
    End Enum
End Namespace

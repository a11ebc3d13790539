''' <summary>Key codes that MessageForm and PartLabelForm compare with (Windows virtual-key values).</summary>
Module modPrtDef
    Public Const gKEY_BS As Integer = 8     'BS
    Public Const gKEY_CR As Integer = 13    'ENT
    Public Const gKEY_MO As Integer = 112   'F1
End Module

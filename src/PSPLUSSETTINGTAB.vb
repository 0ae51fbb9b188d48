''' <summary>
''' Pages of the options dialog, as ShowPSSettings and dlgGeneralOptions.SelectIndex take them.
''' </summary>
Friend Enum PSPLUSSETTINGTAB
    General = 0
End Enum

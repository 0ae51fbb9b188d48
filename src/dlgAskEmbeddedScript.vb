''' <summary>
''' The start-up warning about running library scripts. The caller stores CheckBox1 as the
''' setting that decides whether the warning is shown again.
''' </summary>
Public Class dlgAskEmbeddedScript

End Class

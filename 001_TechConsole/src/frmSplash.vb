''' <summary>
''' Holds no code; its designer sets only a "Please Wait..." title and zero client height.
''' </summary>
Public Class frmSplash

End Class

''' <summary>
''' All layout and captions come from the designer part; nothing is added here.
''' </summary>
Public Class frmSplash

End Class

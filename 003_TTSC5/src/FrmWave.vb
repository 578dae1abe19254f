''' <summary>
''' Declares class frmWave with an empty body and no members.
''' </summary>
Public Class frmWave

End Class

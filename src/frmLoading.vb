''' <summary>
''' An empty form class; the test host never writes or closes it.
''' </summary>
Public Class frmLoading
End Class

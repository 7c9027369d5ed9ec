Namespace QUAVAREL.VV.DB
    ''' <summary>
    ''' The application record a host hands to DiagramControl.Applicationdb.
    ''' </summary>
    Public Class clsApplication
    End Class
End Namespace

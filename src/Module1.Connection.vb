Module Module1
    ''' <summary>
    ''' Each request has a connection object of its own, kept with the request, so that one request
    ''' cannot close or reconfigure the connection that another is using.
    ''' </summary>
    Public ReadOnly Property adoconn() As ADODB.Connection
        Get
            If HttpContext.Current.Items("adoconn") Is Nothing Then HttpContext.Current.Items("adoconn") = New ADODB.Connection
            Return HttpContext.Current.Items("adoconn")
        End Get
    End Property
    Public connid As String
    Public MYID As Object
    Public VFPvsSQL As Boolean = True
    Public RDOSERVER As String
    Public MY_SERVERDATA As String
    Public RDOSERVER_TG As String
    Public SCHOOL_NAME As String
    Public PWD As String
    Public UID As String
    Public ADOCONNERRCHAR As String
    Public inbuf(5) As String
    Public getval As Integer
    Public Sub MYCONNADO()
        ADOCONNERRCHAR = "远程数据库或主机已关闭." & "或者网络不通." & "或者数据库未设置完全共享."
        Try
            With adoconn
                .ConnectionString = connid
                .ConnectionTimeout = 40
                ' Uses a client-side cursor, so the static recordsets are fetched in full when
                ' opened.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Mode = ADODB.ConnectModeEnum.adModeUnknown
            End With
            adoconn.Open()
        Catch ex As Exception
            If adoconn.State = ADODB.ObjectStateEnum.adStateOpen Then
                adoconn.Close()
            End If
            ' The caller's MYCONN sends the visitor to ADOCONNERR.ASPX.
            Throw
        End Try
    End Sub
End Module

''' <summary>
''' Values shared by every screen: the lab server's base address and the signed-in session.
''' </summary>
Public Module db
    Public server_url As String
    Public jwt_token As String
    Public user_token As String
    Public pass_token As String
    Public pcu_code As String
    Public pcu_name As String
    Public pHn As String
    Public pttypelist As String
    Public staff As String

    ''' <summary>
    ''' Sets server_url from the ServerUrl setting.
    ''' </summary>
    Public Sub Connectserver()
        server_url = My.Settings.ServerUrl
    End Sub
End Module

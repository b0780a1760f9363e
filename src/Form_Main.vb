''' <summary>
''' The main window: runs the GDS and shows its log.
''' </summary>
Public Class Form_Main

    Private WithEvents CTS As New GDS.GDS.GDS

    Private Sub Form_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CTS.Start()
    End Sub

    ''' <summary>
    ''' Raised on the listening and client threads too, so the line is written on the form's thread.
    ''' </summary>
    Private Sub CTS_GeneralLog(ByVal message As String) Handles CTS.GeneralLog
        BeginInvoke(New Action(Of String)(AddressOf tb_log.AppendText), message & Environment.NewLine)
    End Sub

    Private Sub btn_options_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_options.Click
        CTS.ShowOptions()
    End Sub

    Private Sub btn_clientmanager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_clientmanager.Click
        Dim ClientManager As New Form_ClientManager
        For Each IP As String In CTS.ReturnClients()
            ClientManager.ListView1.Items.Add(IP)
        Next
        ClientManager.Show()
    End Sub
End Class

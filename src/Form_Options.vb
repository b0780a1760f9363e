''' <summary>
''' Options form whose three buttons forward to one GDS.GDS.GDS object, which the constructor
''' receives and stores in the CTS property. Hovering a button writes a description of it into
''' rtb_descriptions, and hovering the form itself restores a generic prompt. The click handlers
''' call CTS without checking it for Nothing, so they depend on the constructor having stored a
''' usable object.
''' </summary>
Public Class Form_Options

    Sub New(ByRef CTS As GDS.GDS.GDS)

        InitializeComponent()

        ' Me is needed because the parameter CTS shadows the property of the same name.
        Me.CTS = CTS
    End Sub


    Public Property CTS As GDS.GDS.GDS
    Private Sub btn_textfiles_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_textfiles.MouseEnter
        rtb_descriptions.Text = "Quickly generate 'Server Verified' Text Files for the \PokemonFiles\ directory." & Environment.NewLine & _
                                "This will also delete all current Text Files inside the \TextFiles\ directory as well."
    End Sub

    ''' <summary>
    ''' This fires when the pointer leaves a button and moves onto the form surface, resetting the
    ''' description text.
    ''' </summary>
    Private Sub Form_Options_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        rtb_descriptions.Text = "Mouseover a Button to see more information on it."
    End Sub

    Private Sub btn_textfiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_textfiles.Click
        CTS.CreateTextFiles()
    End Sub

    Private Sub btn_refresh_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_refresh.MouseEnter
        rtb_descriptions.Text = "Forces a refresh on the Search Engine."
    End Sub

    Private Sub btn_refresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_refresh.Click
        CTS.RefreshSearcher()
    End Sub

    Private Sub btn_print_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_print.MouseEnter
        rtb_descriptions.Text = "Print to the log the size of the Search Engine."
    End Sub

    Private Sub btn_print_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_print.Click
        ' Any return value is discarded, so this form displays nothing after the call.
        CTS.GetSearchSize()
    End Sub
End Class

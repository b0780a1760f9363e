Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The jobs that the operator starts from the Options screen, and the public HyperInteract calls.
''' </summary>
Public Class OptionsTests
    <Fact>
    Public Sub OptionsButtons_GenerateRefreshAndPrint()
        ' The file is placed straight in PokemonFiles rather than uploaded, for the text-file
        ' button to describe.
        File.WriteAllBytes(Path.Combine(Folder, "PokemonFiles", "Mewtwo.pkm"), PkmFile("mewtwo.pkm"))
        Instance.ShowOptions()
        Dim Options As Form = Application.OpenForms("Form_Options")
        ' Finds a button by control name anywhere on the form, searching nested containers too.
        Dim Button = Function(name As String) CType(Options.Controls.Find(name, True)(0), Button)
        Try
            ' OnMouseEnter is protected, so reflection raises it to show the button's description
            ' without a real mouse.
            GetType(Control).GetMethod("OnMouseEnter", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Button("btn_print"), {EventArgs.Empty})
            Assert.Equal("Print to the log the size of the Search Engine.", Options.Controls.Find("rtb_descriptions", True)(0).Text)

            Button("btn_textfiles").PerformClick()
            Dim ID As String = IDOf(PkmFile("mewtwo.pkm"))
            Dim Record As String() = File.ReadAllLines(Path.Combine(Folder, "TextFiles", ID & ".txt"))
            Assert.Equal({"mewtwo", ID, Path.Combine(Folder, "PokemonFiles", "Mewtwo.pkm"), "127.0.0.1", "Mewtwo"}, Record)

            ' The expected count is every CustomTextFiles record plus the one new TextFiles
            ' record.
            Dim Count As Integer = Directory.GetFiles(Path.Combine(Folder, "CustomTextFiles")).Length + 1
            Button("btn_print").PerformClick()
            Assert.True(LogHas(String.Format("There are {0} Pokemon in the Search Engine.", Count)))

            ' A record written after the last generation counts only after Refresh, which raises
            ' the total by one.
            File.WriteAllLines(Path.Combine(Folder, "TextFiles", "written since.txt"), Record)
            Button("btn_refresh").PerformClick()
            Button("btn_print").PerformClick()
            Assert.True(LogHas(String.Format("There are {0} Pokemon in the Search Engine.", Count + 1)))
        Finally
            ' Closing the form in Finally keeps a failed assert from leaving it open for later
            ' tests.
            Options.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HyperInteract_StoresReservesAndDeletes()
        Dim Hyper As New GDS.HyperInteract.HyperInteract(Folder)
        Dim Data As Byte() = PkmFile("bulbasaur.pkm")
        Dim ID As String = IDOf(Data)
        ' An upload made directly, without a client, still writes its CustomTextFiles record.
        Hyper.CreatePokemonDataFromUploaded(Data, "127.0.0.13")
        Assert.Equal("bulbasaur", File.ReadAllLines(Path.Combine(Folder, "CustomTextFiles", ID & ".txt"))(0))

        Assert.False(Hyper.CheckIP("127.0.0.13"))
        ' A reservation made through ReservationHandler is seen by HyperInteract's CheckIP.
        Assert.True(New GDS.GDS.ReservationHandler().CreateReservation("127.0.0.13", ID))
        Assert.True(Hyper.CheckIP("127.0.0.13"))
        ' ReturnPokemonFile gives the path of the reserved file, whose bytes equal the upload.
        Assert.Equal(Data, File.ReadAllBytes(Hyper.ReturnPokemonFile("127.0.0.13")))

        Hyper.DeleteReservation("127.0.0.13")
        Assert.False(Hyper.CheckIP("127.0.0.13"))
        ' Deleting a reservation that no longer exists throws GlobalDistributionException.
        Assert.Throws(Of GDS.GDSException.GlobalDistributionException)(Sub() Hyper.DeleteReservation("127.0.0.13"))
    End Sub
End Class

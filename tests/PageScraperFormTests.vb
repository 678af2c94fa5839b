<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class PageScraperFormTests

    <Fact>
    Public Sub MainWindowOpensWithTheControlsItsJobsUse()
        Using form As New PageScraperForm()
            form.Show()
            Application.DoEvents()
            For Each control As Control In New Control() {form.MainBrowser, form.ScriptBrowser, form.ResultTextBox, form.UrlTextBox, form.InputTextBox, form.OffsetTextBox, form.textBox15, form.EnableCheckBox, form.StopButton, form.StartButton, form.TaskProgressBar, form.StatusMessageLabel, form.HomeLink, form.LoadingPictureBox, form.ErrorPictureBox}
                Assert.Same(form, control.Parent)
                Assert.True(control.Visible, control.Name)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GetpagesReturnsTheLargestOffsetAfterTheMarkerAndZeroWithout()
        Using form As New PageScraperForm()
            Assert.Equal(20, form.getpages("<a href=""?c=de&zstart=10"">2</a><a href=""?c=de&zstart=20"">3</a><a href=""?id=90"">", "&zs"))
            Assert.Equal(0, form.getpages("<a href=""?c=de&page=20"">3</a>", "&zs"))
        End Using
    End Sub
End Class

Public Class PageHelperTests

    Private Shared Function Load(ByVal address As String) As PageScraperForm
        Dim form As New PageScraperForm()
        form.MainBrowser.Navigate(address)
        Assert.Equal(WebBrowserReadyState.Complete, form.MainBrowser.ReadyState)
        Return form
    End Function

    <Fact>
    Public Sub ExtractPageTextReadsTheListingTotal()
        Using form As PageScraperForm = Load("http://www.bookr.com/lyrik/ist-von-der-rubrik?c=de")
            Assert.Equal("23", form.ExtractPageText())
        End Using
        Using form As PageScraperForm = Load("http://www.bookr.com/autoreninfo/profil")
            Assert.Equal("", form.ExtractPageText())
        End Using
    End Sub

    <Fact>
    Public Sub ExtractPageValueReadsTheFirstAnchorsId()
        Using form As PageScraperForm = Load("https://www.bookr.com/prosa/ist-von-der-rubrik/")
            Assert.Equal("1001", form.ExtractPageValue())
        End Using
        Using form As PageScraperForm = Load("http://www.bookr.com/")
            Assert.Equal("", form.ExtractPageValue())
        End Using
    End Sub
End Class

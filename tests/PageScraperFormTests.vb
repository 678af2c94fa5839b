<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Checks that the main window shows the controls the jobs use, and how getpages reads page offsets
''' out of listing markup.
''' </summary>
Public Class PageScraperFormTests

    <Fact>
    Public Sub MainWindowOpensWithTheControlsItsJobsUse()
        Using form As New PageScraperForm()
            ' Control.Visible reads true only once the control and its form are shown, so without
            ' Show and DoEvents every Visible check would fail.
            form.Show()
            Application.DoEvents()
            For Each control As Control In New Control() {form.MainBrowser, form.ScriptBrowser, form.CategoryTextBox, form.UrlTextBox, form.PageCountTextBox, form.OffsetTextBox, form.AnchorIdTextBox, form.DeleteComparisonListCheckBox, form.CrawlButton, form.SaveTitlesButton, form.TaskProgressBar, form.StatusMessageLabel, form.HomeLink, form.LoadingPictureBox, form.ErrorPictureBox}
                Assert.Same(form, control.Parent)
                Assert.True(control.Visible, control.Name)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GetpagesReturnsTheLargestOffsetAfterTheMarkerAndZeroWithout()
        Using form As New PageScraperForm()
            ' The first two links carry "&zs" followed by zstart values 10 and 20, and the larger,
            ' 20, comes back; 90 sits behind "?id=" rather than the marker, so it does not count.
            Assert.Equal(20, form.getpages("<a href=""?c=de&zstart=10"">2</a><a href=""?c=de&zstart=20"">3</a><a href=""?id=90"">", "&zs"))
            ' With "&page=" in place of "&zstart", no offset follows the marker, and the result is
            ' 0 rather than an error.
            Assert.Equal(0, form.getpages("<a href=""?c=de&page=20"">3</a>", "&zs"))
        End Using
    End Sub
End Class

''' <summary>
''' Checks the helpers that read from or act on the page loaded in MainBrowser, using listing pages
''' built from rows.txt ten rows at a time.
''' </summary>
Public Class PageHelperTests

    ''' <summary>
    ''' Each test here relies on the page having fully loaded by the time Navigate returns, because
    ''' ReadyState is checked straight away.
    ''' </summary>
    Private Shared Function Load(ByVal address As String) As PageScraperForm
        Dim form As New PageScraperForm()
        form.MainBrowser.Navigate(address)
        Assert.Equal(WebBrowserReadyState.Complete, form.MainBrowser.ReadyState)
        Return form
    End Function

    <Fact>
    Public Sub ExtractPageTextReadsTheListingTotal()
        ' The lyrik category has 23 rows, so its listing prints "Insgesamt 23 Texte". The profile
        ' address is neither a listing nor the author directory, so it gets a plain page with no
        ' total and the helper returns an empty string.
        Using form As PageScraperForm = Load("http://www.bookr.com/lyrik/ist-von-der-rubrik?c=de")
            Assert.Equal("23", form.ExtractPageText())
        End Using
        Using form As PageScraperForm = Load("http://www.bookr.com/autoreninfo/profil")
            Assert.Equal("", form.ExtractPageText())
        End Using
    End Sub

    <Fact>
    Public Sub ExtractPageValueReadsTheFirstAnchorsId()
        ' Row ids are 1001 plus the row's index, so the first row of the zstart-0 page is
        ' text_1001. The root address gets a plain page with no anchors.
        Using form As PageScraperForm = Load("https://www.bookr.com/prosa/ist-von-der-rubrik/")
            Assert.Equal("1001", form.ExtractPageValue())
        End Using
        Using form As PageScraperForm = Load("http://www.bookr.com/")
            Assert.Equal("", form.ExtractPageValue())
        End Using
    End Sub

    <Fact>
    Public Sub ClickMatchingLinksOpensTheFirstIconLinkOnly()
        ' The listing ends with two icon links, to /merken/eins and then /merken/zwei, and only
        ' the first is followed.
        Using form As PageScraperForm = Load("http://www.bookr.com/lyrik/ist-von-der-rubrik?c=de")
            form.ClickMatchingLinks()
            Assert.Equal("http://www.bookr.com/merken/eins", form.MainBrowser.Url.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub ClickMatchingButtonsFocusesTheAnchorWithTheIdInTheAnchorIdBox()
        ' No row has id text_9999, so nothing receives focus. text_1003 is the third row of the
        ' first page (index 2).
        Using form As PageScraperForm = Load("http://www.bookr.com/lyrik/ist-von-der-rubrik?c=de")
            form.AnchorIdTextBox.Text = "text_9999"
            form.ClickMatchingButtons()
            Assert.Null(form.MainBrowser.Document.ActiveElement)
            form.AnchorIdTextBox.Text = "text_1003"
            form.ClickMatchingButtons()
            Assert.Equal("text_1003", form.MainBrowser.Document.ActiveElement.GetAttribute("id"))
        End Using
    End Sub

    <Fact>
    Public Sub ParseResponseTextReturnsTheValueInsideTheFontTag()
        Using form As New PageScraperForm()
            Assert.Equal("1.234", form.ParseResponseText("<td><font face=arial size=1>1.234</font></td>"))
            ' Thirty characters between the font tags give an empty string rather than the text.
            Assert.Equal("", form.ParseResponseText("<font face=arial size=1>" & New String("x"c, 30) & "</font>"))
        End Using
    End Sub

    <Fact>
    Public Sub InvokeDocumentScriptGivesScriptBrowserADocumentAndHandsItTheJoinedScript()
        ' Console output is captured because the script handed to ScriptBrowser is printed rather
        ' than returned.
        Dim printed As New IO.StringWriter()
        Dim console As IO.TextWriter = System.Console.Out
        System.Console.SetOut(printed)
        Using form As New PageScraperForm()
            form.InvokeDocumentScript("alert(1);", "close();")
            ' The console is restored before any assertion, so a failing assert cannot leave
            ' Console.Out pointing at the StringWriter for later tests.
            System.Console.SetOut(console)
            Assert.Equal("about:blank", form.ScriptBrowser.Url.ToString())
            Assert.Equal(WebBrowserReadyState.Complete, form.ScriptBrowser.ReadyState)
            ' The two script arguments are joined with no separator inside the eval wrapper.
            Assert.Equal("eval ('(""alert(1);close();"")');", printed.ToString().Trim())
        End Using
    End Sub
End Class

''' <summary>
''' Drives the form's jobs through its controls and checks what they request, using the log of
''' requested addresses.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Invoking a control's protected OnXxx method by reflection raises the event without real
    ''' mouse or keyboard input.
    ''' </summary>
    Private Shared Sub Raise(ByVal control As Control, ByVal name As String, ByVal e As EventArgs)
        control.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {e})
    End Sub

    <Fact>
    Public Sub HomeLinkOpensTheStartAddress()
        Using form As New PageScraperForm()
            form.Show()
            Raise(form.HomeLink, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(form.HomeLink.Links(0)))
            Assert.Equal("http://www.twitter.com/sampleprofile", form.MainBrowser.Url.ToString())
            ' The request shows up as the newest line of the log.
            Assert.Equal("http://www.twitter.com/sampleprofile", SiteLog().Last())
        End Using
    End Sub

    <Fact>
    Public Sub CursorIsTheHandOverTheHomeLinkAndTheDefaultAfterLeaving()
        Using form As New PageScraperForm()
            form.Show()
            Raise(form.HomeLink, "OnMouseEnter", EventArgs.Empty)
            ' Entering and hovering both set the hand cursor, and leaving restores the default
            ' each time.
            Assert.Same(Cursors.Hand, Cursor.Current)
            Raise(form.HomeLink, "OnMouseLeave", EventArgs.Empty)
            Assert.Same(Cursors.Default, Cursor.Current)
            Raise(form.HomeLink, "OnMouseHover", EventArgs.Empty)
            Assert.Same(Cursors.Hand, Cursor.Current)
            Raise(form.HomeLink, "OnMouseLeave", EventArgs.Empty)
            Assert.Same(Cursors.Default, Cursor.Current)
        End Using
    End Sub

    Private Shared Function SiteLog() As String()
        ' Reads the file named by SITE_LOG, one requested address per line with the newest last.
        Return IO.File.ReadAllLines(Environment.GetEnvironmentVariable("SITE_LOG"))
    End Function

    <Fact>
    Public Sub CrawlVisitsTheListingPagesAndEachAddressOnEveryPass()
        Using form As New PageScraperForm()
            form.Show()
            form.CategoryTextBox.Text = "lyrik"
            form.PageCountTextBox.Text = "20"
            form.OffsetTextBox.Text = "0"
            form.UrlTextBox.Text = "http://www.bookr.com/text/1001, http://www.bookr.com/text/1002"
            ' The log length is taken before the click so that only this crawl's requests are
            ' compared.
            Dim before As Integer = SiteLog().Length
            form.CrawlButton.PerformClick()
            ' With offset 0 and page count 20, listing pages are requested at zstart "", 10 and
            ' 20. That makes three passes, each followed by both text addresses in the order given
            ' in UrlTextBox, after one search address is requested first.
            Assert.Equal({"http://www.bookr.com/de/a-suche?L_0=&pc=&ort=&from-months=0&ptype=alle&rubric=&sort=escdate",
                          "http://www.bookr.com/lyrik/ist-von-der-rubrik?c=de&L_0=&pc=&ort=&from-months=0&ptype=alle&rubric=&sort=escdate&zstart=",
                          "http://www.bookr.com/text/1001", "http://www.bookr.com/text/1002",
                          "http://www.bookr.com/lyrik/ist-von-der-rubrik?c=de&L_0=&pc=&ort=&from-months=0&ptype=alle&rubric=&sort=escdate&zstart=10", "http://www.bookr.com/text/1001", "http://www.bookr.com/text/1002",
                          "http://www.bookr.com/lyrik/ist-von-der-rubrik?c=de&L_0=&pc=&ort=&from-months=0&ptype=alle&rubric=&sort=escdate&zstart=20", "http://www.bookr.com/text/1001", "http://www.bookr.com/text/1002"},
                         SiteLog().Skip(before))
            Assert.Equal(100, form.TaskProgressBar.Value)
            Assert.Equal("http://www.bookr.com/text/1001, http://www.bookr.com/text/1002", form.UrlTextBox.Text)
            Assert.False(form.LoadingPictureBox.Visible Or form.ErrorPictureBox.Visible)
            ' A category with no texts has no total on its page: one page is visited.
            form.CategoryTextBox.Text = "krimi"
            ' The krimi category has no rows, so its listing has no total and no page links. The
            ' box is then expected to read "2", and the last request is the second text address.
            form.PageCountTextBox.Text = ""
            form.CrawlButton.PerformClick()
            Assert.Equal("2", form.PageCountTextBox.Text)
            Assert.Equal("http://www.bookr.com/text/1002", SiteLog().Last())
        End Using
    End Sub

    <Fact>
    Public Sub SaveTitlesWritesOneLinePerRowOfThePagesTheListingNames()
        ' The timer ticks while the finishing message box blocks PerformClick. Each tick closes
        ' every open form other than the main one and reads its private msgbox_text field, so the
        ' click can return.
        Using form As New PageScraperForm(), closer As New Timer With {.Interval = 200}
            Dim shown As String = Nothing
            AddHandler closer.Tick, Sub()
                                        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                                            If open IsNot form Then
                                                shown = open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(open)
                                                open.Close()
                                            End If
                                        Next
                                    End Sub
            form.Show()
            form.CategoryTextBox.Text = "lyrik"
            form.PageCountTextBox.Text = "7"
            form.DeleteComparisonListCheckBox.Checked = True
            ' An empty comparison list with the delete box checked is expected to be removed by
            ' the run.
            IO.File.WriteAllText("Titel vergleichsliste.csv", "")
            closer.Start()
            form.SaveTitlesButton.PerformClick()
            Assert.Equal("Fertig", shown)
            Assert.False(IO.File.Exists("Titel vergleichsliste.csv"))
            Dim lines() As String = IO.File.ReadAllLines("Titel lyrik.csv")
            ' There is one line for each of lyrik's 23 rows: the link text, then the four other
            ' cells, joined with ";".
            Assert.Equal(23, lines.Length)
            Assert.Equal("Herbstlied;Anna Berg;Gedicht;84;03.10.2026", lines(0))
            Assert.Equal("Sternstunde;Nora Lorenz;Gedicht;108;04.05.2026", lines(22))
            Assert.Equal("23", form.StatusMessageLabel.Text)
            ' The run started with a page count of 7, and after a 23-row total the box reads 30.
            Assert.Equal("30", form.PageCountTextBox.Text)
        End Using
    End Sub
End Class

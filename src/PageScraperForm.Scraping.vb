Partial Public Class PageScraperForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Crawls result pages of the chosen category in steps of ten: it loads a first page to read
    ''' the total count, then, for each offset from the offset box up to that plus the count box,
    ''' loads the page and runs ProcessUrl once per comma-separated address in UrlTextBox.
    ''' </summary>
    Private Sub RunCrawl(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrawlButton.Click
        Dim startOffset, lastPage As Integer
        Dim maxPage, entryIndex As Integer
        Try
            CrawlTimer.Start()
            TaskProgressBar.Value = 10
            Dim endOffset As Integer
            Dim entry, category, baseUrl As String
            Dim waitCount As Integer

            category = CategoryTextBox.Text
            ' EncodeCategory's output becomes part of the base URL below.
            category = EncodeCategory(category)


            MainBrowser.Navigate("https://www.bookr.com/de/a-suche?L_0=&pc=&ort=&from-months=0&ptype=alle&rubric=&sort=escdate")
            waitCount = 0
            ' Keeps looping until the browser reports Complete and the counter has reached 50000,
            ' so every page load yields at least 50000 DoEvents calls.
            While ((MainBrowser.ReadyState <> WebBrowserReadyState.Complete Or waitCount < 50000))
                Application.DoEvents()
                waitCount = waitCount + 1
            End While
            ' The "Autoren" check uses the raw box text, while the other branch builds the URL
            ' from the encoded category with slashes escaped as %2F.
            If CategoryTextBox.Text = "Autoren" Then
                baseUrl = "https://www.bookr.com/autoreninfo/verzeichnis/"
                MainBrowser.Navigate(baseUrl & "%.html")
            Else
                category = category.Replace("/", "%2F")
                baseUrl = "http://www.bookr.com/" & category & "/ist-von-der-rubrik?c=de&L_0=&pc=&ort=&from-months=0&ptype=alle&rubric=&sort=escdate&zstart="
                MainBrowser.Navigate(baseUrl)
            End If

            waitCount = 0
            While ((MainBrowser.ReadyState <> WebBrowserReadyState.Complete Or waitCount < 50000))
                Application.DoEvents()
                waitCount = waitCount + 1
            End While

            Dim offset As Integer
            offset = 0
            ' The text total read from the page sets the last page; a page without one reads as zero,
            ' and zero is raised to one so at least one page is visited.
            lastPage = Val(ExtractPageText())
            If lastPage = 0 Then
                lastPage = 1
            End If
            If IsNumeric(OffsetTextBox.Text) = True Then
                offset = OffsetTextBox.Text
            Else

                OffsetTextBox.Text = 0
            End If
            ' One page beyond the read total is allowed as the page limit.
            maxPage = lastPage + 1
            ' An empty or non-numeric page count defaults to maxPage; after that the count is
            ' always numeric, so the later fallback of 10 is not reached.
            If IsNumeric(PageCountTextBox.Text) = False Then
                PageCountTextBox.Text = maxPage
            End If
            If IsNumeric(PageCountTextBox.Text) = False Then
                PageCountTextBox.Text = 10
            End If
            Dim pageCount As Integer
            startOffset = OffsetTextBox.Text
            pageCount = PageCountTextBox.Text
            endOffset = startOffset + pageCount
            ' Offset advances by ten per pass. Example: offset box 0 and count box 30 gives passes
            ' at offsets 0, 10, 20 and 30, stopping earlier if offset / 10 exceeds maxPage.
            While ((offset / 10) <= maxPage And offset <= endOffset)
                Dim pageUrl As String
                ' An author page's number is offset / 10 rounded, plus one: offset 20 appends "3" to
                ' baseUrl; other categories' baseUrl ends in the paging parameter, which takes the offset.
                pageUrl = baseUrl & (Math.Round(offset / 10, 0) + 1)
                If CategoryTextBox.Text <> "Autoren" Then pageUrl = baseUrl & offset
                ' Below offset 10 the page already loaded above is used without navigating again.
                If offset >= 10 Then
                    Me.MainBrowser.Navigate(pageUrl)
                    waitCount = 0
                    ' Waits at least 200000 iterations and leaves once the counter passes 600000,
                    ' even if the page is still loading.
                    While ((MainBrowser.ReadyState <> WebBrowserReadyState.Complete Or waitCount < 200000))
                        Application.DoEvents()
                        waitCount = waitCount + 1
                        If waitCount > 600000 Then Exit While
                    End While
                End If

                Dim savedUrl As String
                Dim entries() As String
                ' UrlTextBox holds a comma-separated list; its text is saved so it can be restored
                ' after each entry has been written into it.
                savedUrl = UrlTextBox.Text
                entries = savedUrl.Split(","c)
                For entryIndex = 0 To entries.Length - 1
                    entry = entries(entryIndex)
                    If entry.Length > 1 Then
                        ' Only one leading and one trailing space are removed; entries shorter
                        ' than two characters after this are skipped.
                        If entry.Substring(0, 1) = " " Then entry = entry.Substring(1, entry.Length - 1)
                        If entry.Substring(entry.Length - 1, 1) = " " Then entry = entry.Substring(0, entry.Length - 1)
                    End If
                    If entry.Length >= 2 Then
                        ' ProcessUrl takes its address from UrlTextBox, so each entry is placed
                        ' there before the call.
                        UrlTextBox.Text = entry
                        ProcessUrl()
                        waitCount = 0
                        While waitCount < 100000
                            Application.DoEvents()
                            waitCount = waitCount + 1
                        End While
                    End If
                Next
                waitCount = 0
                While waitCount < 80000
                    Application.DoEvents()
                    waitCount = waitCount + 1
                End While
                UrlTextBox.Text = savedUrl
                offset = offset + 10
            End While
            TaskProgressBar.Value = 100
            CrawlTimer.Stop()

            HideStatusPanels()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Scans paragraphs shorter than 150 characters that contain "Wortanzahl", strips their tags,
    ''' takes up to 100 characters starting after "Insgesamt", cuts before "Texte", and removes
    ''' dots and spaces. The last matching paragraph wins, and an empty string is returned when none
    ''' match. With no As clause, the result is returned as Object.
    ''' </summary>
    Public Function ExtractPageText()
        Try
            Dim paragraph As System.Windows.Forms.HtmlElement
            Dim paragraphs As System.Windows.Forms.HtmlElementCollection

            Dim content, part As String
            Dim pos, pos2 As Integer
            content = ""
            paragraphs = MainBrowser.Document.GetElementsByTagName("p")
            For Each paragraph In paragraphs
                If paragraph.OuterHtml.Contains("Wortanzahl") And paragraph.OuterHtml.Length < 150 Then

                    content = paragraph.OuterHtml
                    content = System.Text.RegularExpressions.Regex.Replace(content, "<.*?>", String.Empty, System.Text.RegularExpressions.RegexOptions.Singleline)

                    part = "Insgesamt"
                    pos = InStr(1, content, part)
                    part = Mid(content, pos + Len(part), 100)
                    pos2 = InStr(1, part, "Texte")
                    part = Mid(part, 1, pos2 - 1)

                    content = part.Replace(".", "")
                    content = content.Replace(" ", "")
                End If
            Next
            ExtractPageText = content
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Scrapes the chosen category into a CSV list through ScrapeDocument, then counts that file's
    ''' lines and shows the count in StatusMessageLabel.
    ''' </summary>
    Private Sub SaveResults(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles SaveTitlesButton.Click
        Try
            TaskProgressBar.Value = 10
            If DeleteComparisonListCheckBox.Checked = True Then
                ' When the checkbox is set, the old comparison list is deleted first; a failed
                ' delete, such as a missing file, is ignored.
                Dim oldList As String = _outputFolder & "Titel vergleichsliste.csv"
                Try
                    Kill(oldList)
                Catch ex As Exception

                End Try
            End If
            Dim waitCount As Integer
            Dim category, line As String
            Dim lineCount As Integer



            category = CategoryTextBox.Text
            category = EncodeCategory(category)
            If CategoryTextBox.Text = "Autoren" Then
                MainBrowser.Navigate("www.literaturport.de/Autoren.html")
            Else
                MainBrowser.Navigate("http://www.bookr.com/" & category & "/ist-von-der-rubrik/?L_0&pc&L_0&L_5&L_1%5Bbiografie%5D&L_1%5Btexte%5D&L_1%5Bzitate%5D&from-months&from-years&L_6&L_11%5Bdramaturgie%5D&L_11%5Btexte%5D&L_11%5Bzitate%5D&sort&L_12%5Bdramaturgie%5D&L_12%5Btexte%5D&L_12%5Bzitate%5D")
            End If

            waitCount = 0
            ' Same wait pattern as the crawl, with a minimum of 10000 iterations.
            While ((MainBrowser.ReadyState <> WebBrowserReadyState.Complete Or waitCount < 10000))
                Application.DoEvents()
                waitCount = waitCount + 1
            End While
            ' Only the exact text "7" makes the page total be read from the loaded document, with
            ' 10 added, into the count box.
            If PageCountTextBox.Text = "7" Then

                Dim pageTotal As Integer
                pageTotal = getpages(MainBrowser.DocumentText, "&zs")
                PageCountTextBox.Text = pageTotal + 10
            End If
            ' This category value gets a fixed file name; every other category uses its encoded
            ' form in the name.
            If CategoryTextBox.Text = "1%2Burbe%2Bit" Then
                ScrapeDocument("Titel 1%2Burbe%2Bit.csv", "http://www.bookr.com/" & category & "/ist-von-der-rubrik/?L_1%5Btexte%5D=1&L_0&pc&L_0&L_5&L_1%5Bbiografie%5D&L_1%5Bzitate%5D&from-months&from-years&L_6&L_11%5Bdramaturgie%5D&L_11%5Btexte%5D&L_11%5Bzitate%5D&sort&L_12%5Bdramaturgie%5D&L_12%5Btexte%5D&L_12%5Bzitate%5D", CInt(PageCountTextBox.Text / 10), "5")
            Else
                ScrapeDocument("Titel " & category & ".csv", "http://www.bookr.com/" & category & "/ist-von-der-rubrik/?L_1%5Btexte%5D=1&L_0&pc&L_0&L_5&L_1%5Bbiografie%5D&L_1%5Bzitate%5D&from-months&from-years&L_6&L_11%5Bdramaturgie%5D&L_11%5Btexte%5D&L_11%5Bzitate%5D&sort&L_12%5Bdramaturgie%5D&L_12%5Btexte%5D&L_12%5Bzitate%5D", CInt(PageCountTextBox.Text / 10), "5")
            End If
            lineCount = 0


            Try
                Dim fileNumber As Integer = FreeFile()

                ' The file opened here is named from the raw box text, whereas the file written by
                ' ScrapeDocument uses the encoded category, so the two names match only when
                ' encoding leaves the text unchanged.
                FileOpen(fileNumber, _outputFolder & "Titel " & CategoryTextBox.Text & ".csv", OpenMode.Input)
                ' Reads line by line until end of file; lineCount counts every line read,
                ' including a blank last line, and stays 0 for an empty file.
                Do While Not EOF(fileNumber)
                    line = LineInput(fileNumber)
                    lineCount = lineCount + 1
                Loop

                FileClose(fileNumber)
                StatusMessageLabel.Text = lineCount
            Catch ex As Exception

            End Try
            ' The "Fertig" message is shown even when the line count failed, because that failure
            ' is swallowed by the inner Catch.
            MessageBox.Show("Fertig")
            TaskProgressBar.Value = 100
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Percent-encodes the category for the address; "/" is left as it is.
    ''' </summary>
    Private Function EncodeCategory(ByVal category As String) As String
        EncodeCategory = Uri.EscapeUriString(category)
    End Function

    ''' <summary>
    ''' Opens the address in UrlTextBox in MainBrowser; the caller waits for the page.
    ''' </summary>
    Private Sub ProcessUrl()
        MainBrowser.Navigate(UrlTextBox.Text)
    End Sub

    Private Sub HideStatusPanels()
        LoadingPictureBox.Visible = False
        ErrorPictureBox.Visible = False
    End Sub

    ''' <summary>
    ''' Returns the largest number after "=" that follows an occurrence of marker, such as 20 for
    ''' "&amp;zstart=20" with the marker "&amp;zs"; 0 when the marker is not found.
    ''' </summary>
    Public Function getpages(ByVal html As String, ByVal marker As String) As Integer
        Dim found As System.Text.RegularExpressions.Match
        getpages = 0
        For Each found In System.Text.RegularExpressions.Regex.Matches(html, System.Text.RegularExpressions.Regex.Escape(marker) & "[^=]*=(\d+)")
            If CInt(found.Groups(1).Value) > getpages Then getpages = CInt(found.Groups(1).Value)
        Next
    End Function

    ''' <summary>
    ''' Writes fileName anew with one line per table row of the pages url &amp; "&amp;zstart=" 0, 10, ...
    ''' (pageCount pages): the text of the row's first columnCount cells, joined with ";".
    ''' </summary>
    Private Sub ScrapeDocument(ByVal fileName As String, ByVal url As String, ByVal pageCount As Integer, ByVal columnCount As Integer)
        Dim fileNumber As Integer = FreeFile()
        Dim page, waitCount, cellIndex As Integer
        Dim line As String
        FileOpen(fileNumber, _outputFolder & fileName, OpenMode.Output)
        For page = 0 To pageCount - 1
            MainBrowser.Navigate(url & "&zstart=" & page * 10)
            waitCount = 0
            While ((MainBrowser.ReadyState <> WebBrowserReadyState.Complete Or waitCount < 10000))
                Application.DoEvents()
                waitCount = waitCount + 1
            End While
            For Each row As HtmlElement In MainBrowser.Document.GetElementsByTagName("tr")
                line = ""
                cellIndex = 0
                For Each cell As HtmlElement In row.GetElementsByTagName("td")
                    If cellIndex < columnCount Then
                        If cellIndex > 0 Then line = line & ";"
                        line = line & System.Text.RegularExpressions.Regex.Replace(cell.OuterHtml, "<.*?>", String.Empty, System.Text.RegularExpressions.RegexOptions.Singleline)
                    End If
                    cellIndex = cellIndex + 1
                Next
                PrintLine(fileNumber, line)
            Next
        Next
        FileClose(fileNumber)
    End Sub
End Class

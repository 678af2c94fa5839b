Partial Public Class PageScraperForm
    Inherits Form

    ' --------------------- Enums und Strukturen ------------------------------------------------------------------
    Public Enum Priority
        ''' <summary>
        ''' High and Maximum both equal 200, so they compare equal and a stored value of 200 cannot
        ''' tell which one was meant; Low and Medium sit at 80 and 90.
        ''' </summary>
        None = 0
        Low = 80
        Medium = 90
        High = 200
        Maximum = 200
    End Enum

    ''' <summary>
    ''' A plain integer X/Y pair; Dim inside a Structure makes both fields public.
    ''' </summary>
    Public Structure Coordinates
        Dim X As Integer
        Dim Y As Integer
    End Structure


    '---------------------------------------------------------------------------------------------------------------------------
    Public Function ClickMatchingLinks()

        ' No return type is declared, so the function returns Object, and with no Return statement
        ' that value is always Nothing; any failure is swallowed by the empty Catch.
        Try
            Dim image As HtmlElement
            Dim i, n As Integer

            For Each image In MainBrowser.Document.GetElementsByTagName("IMG")

                ' VB's And does not short-circuit, so all three tests run each time; the n = 0
                ' test means only the first image whose markup holds both icon paths is clicked,
                ' since n becomes 1 afterwards.
                If image.OuterHtml.Contains("/icons/item_stopped_selected_16x16.gif") And image.OuterHtml.Contains("/icons/app_item_width_16x16.gif") And
                   n = 0 Then
                    image.Focus()
                    i = 0

                    ' Pumps the message queue 10000 times so the focus change is processed before
                    ' the click; the wait is counted in iterations, not time.
                    Do While i < 10000
                        Application.DoEvents()
                        i += 1
                    Loop

                    image.InvokeMember("click")
                    n += 1

                End If
            Next
        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Paired with ResetCursorOnLeave: enter shows the hand cursor, leave restores the default; the
    ''' hover pair below does the same.
    ''' </summary>
    Private Sub SetHandCursorOnEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles HomeLink.MouseEnter
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub ResetCursorOnLeave(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles HomeLink.MouseLeave
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub SetHandCursorOnHover(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles HomeLink.MouseHover
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub ResetCursorOnHover(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles HomeLink.MouseLeave
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Only the first anchor is read because of Exit For; with no anchors, html is never assigned and
    ''' Nothing is returned.
    ''' </summary>
    Public Function GetElementsHtml()
        Dim anchors As System.Windows.Forms.HtmlElementCollection
        Dim html As Object
        Dim anchor As HtmlElement

        anchors = MainBrowser.Document.GetElementsByTagName("a")
        For Each anchor In anchors
            html = anchor.OuterHtml
            Exit For
        Next
        Return html
    End Function

    Public Function ExtractPageValue()
        Dim html As String

        Try

            html = CStr(GetElementsHtml())
            Dim marker As String = "id="
            ' Example: if "id=" starts at position 4, the cut starts at 13 and takes up to 150
            ' characters; if "id=" is missing, InStr gives 0 and the cut starts at 9.
            Dim idposition As Integer = InStr(1, html, marker)
            Dim cutstring As String = Mid(html, idposition + 9, 150)
            marker = ControlChars.Quote
            Dim idValue As String = ""

            Try

                ' Without a double quote in the cut, InStr gives 0, Mid gets length -1 and throws,
                ' and the inner Catch leaves idValue empty, so "" is returned.
                idposition = InStr(1, cutstring, marker)
                idValue = Mid(cutstring, 1, idposition - 1)

            Catch

            End Try

            ExtractPageValue = idValue
        Catch ex As Exception



        End Try
    End Function


    Public Function ParseResponseText(ByVal html As String)
        Try
            Dim trimmed As String
            Dim marker As String
            Dim idposition As Integer
            Dim word As String
            Dim cutstring As String

            word = "<font face=arial size=1>"
            ' Example: a tag found at position 10 makes the cut start at 10, covering 50
            ' characters with the tag, and the value is taken up to the first "</font>" inside
            ' that window; the Replace below removes the tag.
            idposition = InStr(1, html, word)
            cutstring = Mid(html, idposition, 50)
            marker = "</font>"
            trimmed = ""


            Try
                ' If "</font>" is not within those 50 characters, Mid throws on length -1 and
                ' trimmed stays "", so the early return below is skipped.
                idposition = InStr(1, cutstring, marker)
                trimmed = Mid(cutstring, 1, idposition - 1)
                trimmed = trimmed.Replace("<font face=arial size=1>", "")

            Catch ex As Exception

            End Try

            If trimmed <> "" Then
                Return trimmed
            End If

            marker = ""

            Try
                idposition = InStr(1, cutstring, marker)
                trimmed = Mid(cutstring, 1, idposition - 1)
                trimmed = trimmed.Replace("", "")

            Catch ex As Exception

            End Try

            Return trimmed
        Catch ex As Exception

        End Try

    End Function

    Public Function ClickMatchingButtons()

        Try
            Dim i As Integer
            Dim matchCount As Integer = 0

            For Each anchor As HtmlElement In MainBrowser.Document.GetElementsByTagName("A")
                ' matchCount counts matched anchors, so at most 10 whose id equals AnchorIdTextBox.Text are
                ' processed; Equals here is an exact, case-sensitive comparison.
                If anchor.GetAttribute("id").Equals(AnchorIdTextBox.Text) And matchCount < 10 Then
                    anchor.Focus()

                    For Each btn As HtmlElement In MainBrowser.Document.GetElementsByTagName("")
                        If btn.OuterHtml.Contains("") And btn.OuterHtml.Contains("") And matchCount < 10 Then
                            btn.Focus()
                            i = 0
                            Do While i < 10000
                                Application.DoEvents()
                                i += 1
                            Loop
                            btn.InvokeMember("click")
                        End If
                    Next

                    matchCount += 1
                End If
            Next
        Catch ex As Exception

        End Try

    End Function


#Region "testskript"

    Public Function InvokeDocumentScript(ByVal inject As String, ByVal jscinject As String)
        Dim script As String
        Try


            ' Called first so ScriptBrowser has a loaded document before InvokeScript runs.
            EnsureNavigated()
            Dim Parameters(4) As String
            Parameters(0) = ""
            Parameters(1) = inject
            Parameters(2) = ""
            Parameters(3) = jscinject
            Parameters(4) = ""

            ' inject and jscinject end up joined in that order into one string, passed as the
            ' single script argument.
            script = String.Concat(Parameters)
            Me.ScriptBrowser.Document.InvokeScript("", New Object() {script})
            Dim i As Integer

            ' Waits up to 15000 pump iterations for the page to finish, then returns either way.
            Do Until ScriptBrowser.ReadyState = WebBrowserReadyState.Complete Or i >= 15000
                Application.DoEvents()
                i += 1
            Loop
        Catch ex As Exception

        End Try

    End Function

    Public Function EnsureNavigated()
        Try
            ' Reading the Url throws when ScriptBrowser has none yet, which sends control to the
            ' Catch; a browser that already has a Url is left as is.
            Dim currentUrl As String = ScriptBrowser.Url.ToString
        Catch ex As Exception
            ScriptBrowser.Navigate("")
            ' Unlike the wait in InvokeDocumentScript, this loop has no iteration cap.
            Do Until ScriptBrowser.ReadyState = WebBrowserReadyState.Complete
                Application.DoEvents()
            Loop
        End Try

    End Function

#End Region


    ''' <summary>
    ''' Opens the fixed start address in MainBrowser; sender and e are ignored.
    ''' </summary>
    Private Sub NavigateToHome(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles HomeLink.LinkClicked
        MainBrowser.Navigate("http://www.twitter.com/sampleprofile")
    End Sub

End Class

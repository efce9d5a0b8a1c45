' What the list pages show beside the rows: the pager, the options of each row and the export links.
Partial Public Class AspNetMaker9_Travel_System_Centralized

    Public Shared Function EW_CONVERT_TO_INT(value As Object) As Integer
        Return If(IsNumeric(value), Convert.ToInt32(value), 0)
    End Function

    ' Sets each name, value pair of the array into the attributes
    Public Shared Sub EW_SETATTR(attrs As cAttributes, pairs As String(,))
        For i As Integer = 0 To pairs.GetUpperBound(0)
            attrs(pairs(i, 0)) = pairs(i, 1)
        Next
    End Sub

    '
    ' The first / previous / next / last pager of a list
    '
    Public Class cPrevNextPager
        Public Class cButton
            Public Enabled As Boolean
            Public Start As Integer
        End Class

        Public FirstButton As New cButton(), PrevButton As New cButton(), NextButton As New cButton(), LastButton As New cButton()
        Public RecordCount As Integer, PageCount As Integer, CurrentPage As Integer, FromIndex As Integer, ToIndex As Integer

        Public Sub New(startRec As Integer, displayRecs As Integer, totalRecs As Integer)
            RecordCount = totalRecs
            If totalRecs <= 0 OrElse displayRecs <= 0 Then Return
            PageCount = (totalRecs + displayRecs - 1) \ displayRecs
            CurrentPage = (startRec - 1) \ displayRecs + 1
            FromIndex = startRec
            ToIndex = Math.Min(startRec + displayRecs - 1, totalRecs)
            Dim lastStart As Integer = (PageCount - 1) * displayRecs + 1
            FirstButton.Start = 1 : FirstButton.Enabled = startRec > 1
            PrevButton.Start = Math.Max(startRec - displayRecs, 1) : PrevButton.Enabled = startRec > 1
            NextButton.Start = startRec + displayRecs : NextButton.Enabled = NextButton.Start <= totalRecs
            LastButton.Start = lastStart : LastButton.Enabled = startRec < lastStart
        End Sub
    End Class

    '
    ' Options shown in their own cells beside each row (links such as edit and delete)
    '
    Public Class cListOptions
        Public Items As New List(Of String())  ' name, header, body

        Public Sub Add(name As String)
            Items.Add(New String() {name, "", ""})
        End Sub

        Public Sub SetBody(name As String, body As String)
            Items.Find(Function(item) item(0) = name)(2) = body
        End Sub

        ' part is "header" or "body"; the options all stand on the left, and none in an export
        Public Sub Render(part As String, pos As String)
            If pos <> "left" OrElse ew_NotEmpty(CurrentTable.Export) Then Return
            For Each item As String() In Items
                ew_Write("<td style=""white-space: nowrap;"">" & If(part = "header", "&nbsp;", item(2)) & "</td>")
            Next
        End Sub
    End Class

    '
    ' The export links of a list: a printer-friendly view
    '
    Public Class cExportOptions
        Public PrintUrl As String

        Public Sub New(printUrl As String)
            Me.PrintUrl = printUrl
        End Sub

        Public Sub Render(part As String)
            If ew_Empty(CurrentTable.Export) Then ew_Write("<a href=""" & ew_HtmlEncode(PrintUrl) & """>Printer Friendly</a>")
        End Sub
    End Class
End Class

' Stand-in for the Gecko browser control's layout (namespace Gecko): the plainest layout the chat page needs, with
' no renderer and no layout engine. The page is laid out as the project's own painter (GeckoChat's GeckoBox.OnPaint)
' stacks it: each element of class "contents" is a row, its text (an image counting as its alt text, a style sheet
' in it as none) wrapped to the control's width in the font of the first <style>'s body rule; rows start 2 pixels
' down with 4 pixels between them; a row whose ancestor carries a class that the sheet's ".class" rule hides
' (display: none), or a style of its own that hides it, takes no room. Form fields and other boxes take no room of
' their own, so the mouse cannot reach them.
Namespace Gecko

    ''' <summary>Where the rows of one document lie, for one width.</summary>
    Friend NotInheritable Class GeckoLayout

        Private Const Top As Integer = 2
        Private Const Gap As Integer = 4

        Private Shared ReadOnly s_Rule As New Regex("([^{}]+)\{([^}]*)\}")
        Private Shared ReadOnly s_Measure As Graphics = Graphics.FromImage(New Bitmap(1, 1))

        Private ReadOnly m_Rows As New List(Of Row)

        Friend ReadOnly Width As Integer
        Friend ReadOnly Font As Font
        ''' <summary>The height of all rows as they are stacked.</summary>
        Friend ReadOnly Height As Integer

        Private Class Row
            Friend Element As IElement
            Friend Top As Integer
            Friend Height As Integer
        End Class

        Friend Sub New(document As IDocument, width As Integer)
            Me.Width = width
            Dim hidden As New List(Of String)
            Font = New Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular, GraphicsUnit.Point)
            Dim style As IElement = If(document.Head Is Nothing, Nothing, document.Head.Children.FirstOrDefault(Function(e) TypeOf e Is IHtmlStyleElement))
            If style IsNot Nothing Then
                For Each rule As Match In s_Rule.Matches(style.InnerHtml)
                    Dim selector As String = rule.Groups(1).Value.Trim()
                    Dim values As New Dictionary(Of String, String)
                    For Each declaration As String In rule.Groups(2).Value.Split(";"c)
                        Dim c As Integer = declaration.IndexOf(":"c)
                        If c > 0 Then values(declaration.Substring(0, c).Trim()) = declaration.Substring(c + 1).Trim()
                    Next
                    If selector = "body" Then
                        Font = BodyFont(values)
                    ElseIf selector.StartsWith(".") AndAlso values.ContainsKey("display") AndAlso values("display") = "none" Then
                        hidden.Add(selector.Substring(1))
                    End If
                Next
            End If
            Dim format As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
            Dim y As Integer = Top
            For Each contents As IElement In document.GetElementsByClassName("contents")
                If IsHidden(contents, hidden) Then Continue For
                Dim h As Integer
                SyncLock s_Measure
                    h = CInt(Math.Ceiling(s_Measure.MeasureString(PaintedText(contents), Font, Math.Max(width, 1), format).Height))
                End SyncLock
                m_Rows.Add(New Row With {.Element = contents, .Top = y, .Height = h})
                y += h + Gap
            Next
            Height = y
        End Sub

        Private Shared Function IsHidden(element As IElement, hidden As List(Of String)) As Boolean
            Do While element IsNot Nothing
                If hidden.Contains(element.ClassName) OrElse ("" & element.GetAttribute("style")).Contains("display: none") Then Return True
                element = element.ParentElement
            Loop
            Return False
        End Function

        ''' <summary>The body rule's font-family and font-size, with the units read as the painter reads them.</summary>
        Private Shared Function BodyFont(values As Dictionary(Of String, String)) As Font
            Dim family As String = "Microsoft Sans Serif"
            Dim size As String = "11pt"
            If values.ContainsKey("font-family") AndAlso values("font-family").Length > 0 Then family = values("font-family")
            If values.ContainsKey("font-size") AndAlso values("font-size").Length > 0 Then size = values("font-size")
            Dim unit As String = If(size.EndsWith("%"), "%", size.Substring(size.Length - 2).ToLower())
            Dim number As Single
            ' A size it cannot read (a keyword such as "large") is left at the default, as a browser drops it.
            If Not Single.TryParse(size.Substring(0, size.Length - unit.Length), number) Then Return New Font(family, 11, GraphicsUnit.Point)
            Select Case unit
                Case "%" : Return New Font(family, number / 100 * 10, GraphicsUnit.Point)
                Case "px" : Return New Font(family, number, GraphicsUnit.Pixel)
                Case "mm" : Return New Font(family, number, GraphicsUnit.Millimeter)
                Case "cm" : Return New Font(family, number * 10, GraphicsUnit.Millimeter)
                Case "em" : Return New Font(family, number * 10, GraphicsUnit.Point)
                Case "in" : Return New Font(family, number, GraphicsUnit.Inch)
                Case "ex" : Return New Font(family, number * 5, GraphicsUnit.Point)
                Case "pc" : Return New Font(family, number * 12, GraphicsUnit.Point)
                Case Else : Return New Font(family, number, GraphicsUnit.Point)
            End Select
        End Function

        ''' <summary>The text of a node as painted (a style sheet in it left out), each image as its alt text, and the element each piece belongs to.</summary>
        Private Shared Sub Pieces(node As INode, into As List(Of KeyValuePair(Of String, IElement)))
            For Each child As INode In node.ChildNodes
                If child.NodeType = AngleSharp.Dom.NodeType.Text Then
                    into.Add(New KeyValuePair(Of String, IElement)(child.TextContent, child.ParentElement))
                ElseIf TypeOf child Is IHtmlStyleElement Then
                    Continue For
                ElseIf TypeOf child Is IHtmlImageElement Then
                    into.Add(New KeyValuePair(Of String, IElement)(If(DirectCast(child, IElement).GetAttribute("alt"), ""), DirectCast(child, IElement)))
                Else
                    Pieces(child, into)
                End If
            Next
        End Sub

        Private Shared Function PaintedText(contents As IElement) As String
            Dim into As New List(Of KeyValuePair(Of String, IElement))
            Pieces(contents, into)
            Return String.Concat(into.Select(Function(p) p.Key))
        End Function

        ''' <summary>The top and height of the rows element holds or lies in; Nothing when it has no row.</summary>
        Friend Function Box(element As IElement) As Rectangle?
            Dim rows = m_Rows.Where(Function(r) element.Contains(r.Element) OrElse r.Element.Contains(element)).ToList()
            If rows.Count = 0 Then Return Nothing
            Return Rectangle.FromLTRB(0, rows.First.Top, Width, rows.Last.Top + rows.Last.Height)
        End Function

        ''' <summary>
        ''' The element whose painted text lies under the point (in page coordinates): in the row at that height, the
        ''' element of the piece of text under it, else the row itself; Nothing outside every row.
        ''' </summary>
        Friend Function ElementAt(x As Integer, y As Integer) As IElement
            Dim row As Row = m_Rows.FirstOrDefault(Function(r) y >= r.Top AndAlso y < r.Top + r.Height)
            If row Is Nothing Then Return Nothing
            Dim into As New List(Of KeyValuePair(Of String, IElement))
            Pieces(row.Element, into)
            Dim text As String = String.Concat(into.Select(Function(p) p.Key))
            Dim format As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
            Dim area As New RectangleF(0, 0, Math.Max(Width, 1), row.Height)
            Dim start As Integer = 0
            ' A format measures at most 32 ranges at a time.
            For first As Integer = 0 To into.Count - 1 Step 32
                Dim batch = into.Skip(first).Take(32).ToList()
                Dim ranges As New List(Of CharacterRange)
                For Each piece In batch
                    ranges.Add(New CharacterRange(start, piece.Key.Length))
                    start += piece.Key.Length
                Next
                format.SetMeasurableCharacterRanges(ranges.ToArray())
                Dim regions As Region()
                SyncLock s_Measure
                    regions = s_Measure.MeasureCharacterRanges(text, Font, area, format)
                    For i As Integer = 0 To batch.Count - 1
                        If batch(i).Key.Length > 0 AndAlso regions(i).IsVisible(x, y - row.Top, s_Measure) Then Return batch(i).Value
                    Next
                End SyncLock
            Next
            Return row.Element
        End Function
    End Class

End Namespace

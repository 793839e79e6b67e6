''' <summary>
''' A stylesheet as a list of rules (selector and declarations). ToString writes it; New(text) parses it back,
''' also when newlines are written as a literal "\n".
''' </summary>
Public Class clsCSS

    Public Elements As New ElementList

    Public Sub New()
    End Sub

    Public Sub New(ByVal Text As String)
        If String.IsNullOrEmpty(Text) Then Exit Sub
        Text = Text.Replace("\n", vbLf)
        ' Drop comments.
        Dim i As Integer = Text.IndexOf("/*")
        Do While i >= 0
            Dim j As Integer = Text.IndexOf("*/", i + 2)
            Text = Text.Remove(i, If(j < 0, Text.Length, j + 2) - i)
            i = Text.IndexOf("/*")
        Loop
        For Each Rule As String In Text.Split("}"c)
            Dim b As Integer = Rule.IndexOf("{"c)
            If b < 0 Then Continue For
            Dim Selector As String = Rule.Substring(0, b).Trim
            If Selector.Length = 0 Then Continue For
            Dim Styles As New StyleList
            For Each Declaration As String In Rule.Substring(b + 1).Split(";"c)
                Dim c As Integer = Declaration.IndexOf(":"c)
                If c > 0 Then Styles.Add(Declaration.Substring(0, c).Trim, Declaration.Substring(c + 1).Trim)
            Next
            Elements.Add(Selector, Styles)
        Next
    End Sub

    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        For Each e As ElementList.Element In Elements
            sb.Append(e.Name).Append(" {").Append(vbNewLine)
            For Each s As StyleList.Style In e.Styles
                sb.Append(vbTab).Append(s.Name).Append(": ").Append(s.Value).Append(";").Append(vbNewLine)
            Next
            sb.Append("}").Append(vbNewLine)
        Next
        Return sb.ToString
    End Function

    Public Class ElementList
        Implements IEnumerable(Of Element)

        Private ReadOnly Items As New List(Of Element)

        Public Structure Element
            Public Name As String
            Public Styles As StyleList

            Public Sub New(ByVal Name As String, ByVal Styles As StyleList)
                Me.Name = Name
                Me.Styles = Styles
            End Sub
        End Structure

        ''' <summary>Adds a rule, or sets its declarations in the rule with that selector.</summary>
        Public Sub Add(ByVal Name As String, ByVal Styles As StyleList)
            Dim Existing As Element = Find(Name)
            If String.IsNullOrEmpty(Existing.Name) Then
                Items.Add(New Element(Name, Styles))
            Else
                For Each s As StyleList.Style In Styles
                    Existing.Styles.Add(s.Name, s.Value)
                Next
            End If
        End Sub

        Public Sub Add(ByVal Item As Element)
            Items.Add(Item)
        End Sub

        ''' <summary>The rule with that selector; an empty Element (Name Nothing) when there is none.</summary>
        Public Function Find(ByVal Name As String) As Element
            For Each e As Element In Items
                If String.Equals(e.Name, Name, StringComparison.OrdinalIgnoreCase) Then Return e
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Element) Implements IEnumerable(Of Element).GetEnumerator
            Return Items.GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator
        End Function
    End Class

    Public Class StyleList
        Implements IEnumerable(Of Style)

        Private ReadOnly Items As New List(Of Style)

        Public Structure Style
            Public Name As String
            Public Value As String

            Public Sub New(ByVal Name As String, ByVal Value As String)
                Me.Name = Name
                Me.Value = Value
            End Sub
        End Structure

        Public Sub New(ByVal ParamArray Styles() As Style)
            If Styles IsNot Nothing Then Items.AddRange(Styles)
        End Sub

        ''' <summary>Sets a declaration, replacing the value of one with the same name.</summary>
        Public Sub Add(ByVal Name As String, ByVal Value As String)
            Remove(Name)
            Items.Add(New Style(Name, Value))
        End Sub

        Public Sub Remove(ByVal Name As String)
            Items.RemoveAll(Function(s) String.Equals(s.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Sub

        ''' <summary>The declaration; an empty Style (Value Nothing) when there is none.</summary>
        Public Function Find(ByVal Name As String) As Style
            For Each s As Style In Items
                If String.Equals(s.Name, Name, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Style) Implements IEnumerable(Of Style).GetEnumerator
            Return Items.GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator
        End Function
    End Class

End Class

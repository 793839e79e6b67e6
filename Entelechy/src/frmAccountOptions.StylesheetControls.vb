' Keeps the stylesheet text in txtCSS in step with the color pickers, the gradient alignment list
' and the font boxes on the CSS tab. Each handler parses the current txtCSS text into a clsCSS
' object, adds or changes the rules for one selector, and writes the serialized sheet back. The
' text box is therefore the only shared state, and every edit builds on whatever an earlier
' handler or the user left there. Handlers act only while tabCSS.Tag is empty, and most also
' require the form to be visible, so a non-empty tag or a hidden form keeps control updates from
' rewriting the text.
Imports System.Windows.Forms.VisualStyles
Imports Entelechy.BNProfile
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.WindowFrame
Imports Entelechy.ColorSelectorBox

Partial Class frmAccountOptions
	Inherits Form

	Friend WithEvents cmbServer As ComboBox

#Region "Custom CSS Settings"
#Region "Window"
	''' <summary>
	''' Rebuilds the body background as a gradient from both gradient colors when the second color
	''' changes. Unlike the other handlers it checks only tabCSS.Tag and not visibility, so it also
	''' runs while the form is hidden as long as the tag is empty.
	''' </summary>
	Private Sub txtCSSBGGradientColor2_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSBGGradientColor2.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) = False Then Exit Sub

		Dim CSS As New clsCSS(txtCSS.Text),
		 Body As clsCSS.ElementList.Element = CSS.Elements.Find("body")

		' Find reports a missing body rule as an element with an empty Name. In that case a new
		' body rule with an empty style list is created and added, so the styles below have
		' somewhere to go.
		If String.IsNullOrEmpty(Body.Name) Then
			Body = New clsCSS.ElementList.Element("body", New clsCSS.StyleList)
			CSS.Elements.Add(Body)
		End If

		' Earlier position and size values are dropped so they do not remain next to the new
		' gradient background.
		Body.Styles.Remove("background-position")
		Body.Styles.Remove("background-size")
		Body.Styles.Add("background-color", "black")
		' Alignment index 0 starts the gradient at the top and any other index starts it at the
		' left. For example, index 1 gives -moz-linear-gradient(left, c1, c2), where c1 and c2 are
		' the two picker colors passed through ColorToRGBA. The black background color sits under
		' the image.
		Body.Styles.Add("background-image", "-moz-linear-gradient(" & IIf(cmbCSSBGGradientAlign.SelectedIndex = 0, "top", "left") & ", " & ColorToRGBA(txtCSSBGGradientColor1.SelectedColor) & ", " & ColorToRGBA(txtCSSBGGradientColor2.SelectedColor) & ")")
		Body.Styles.Add("background-repeat", "no-repeat")
		' The gradient is drawn once and pinned to the viewport instead of tiling or scrolling
		' with the content.
		Body.Styles.Add("background-attachment", "fixed")

		txtCSS.Text = CSS.ToString
	End Sub
#End Region

#Region "Text"
	''' <summary>
	''' VB's And does not short-circuit, so both tests are evaluated. The rule gets a single color
	''' style built from the picker.
	''' </summary>
	Private Sub txtCSSBroadcastColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSBroadcastColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			CSS.Elements.Add("span.broadcast", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSBroadcastColor.SelectedColor))}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	''' <summary>
	''' One picked color goes to both a.d2emote and span.d2emote, so linked and plain emote text
	''' share it.
	''' </summary>
	Private Sub txtCSSD2EmoteColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSD2EmoteColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			CSS.Elements.Add("a.d2emote", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSD2EmoteColor.SelectedColor))}))
			CSS.Elements.Add("span.d2emote", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSD2EmoteColor.SelectedColor))}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub txtCSSEmoteColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSEmoteColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			CSS.Elements.Add("span.emote", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSEmoteColor.SelectedColor))}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub txtCSSErrorColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSErrorColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			CSS.Elements.Add("span.error", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSErrorColor.SelectedColor))}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub txtCSSFriendColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSFriendColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			' Appending !important to the value lets this color win over other declarations that
			' match the same friend links.
			CSS.Elements.Add("a.friend", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSFriendColor.SelectedColor) & " !important")}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub txtCSSInfoColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSInfoColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			CSS.Elements.Add("span.info", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSInfoColor.SelectedColor))}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub txtCSSSelfColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSSelfColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			' Like the friend color, the self color is marked !important so it is not overridden
			' by other rules for these links.
			CSS.Elements.Add("a.self", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSSelfColor.SelectedColor) & " !important")}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub txtCSSSuccessColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSSuccessColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			CSS.Elements.Add("span.success", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSSuccessColor.SelectedColor))}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub txtCSSTextColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSTextColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			CSS.Elements.Add("span.text", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSTextColor.SelectedColor))}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub txtCSSTimestamp_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSTimestamp.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			' Timestamps are table cells, so the selector targets td and not span.
			CSS.Elements.Add("td.timestamp", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSTimestamp.SelectedColor))}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub
	Private Sub txtCSSUserColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSUserColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			' The user link color also carries !important, matching the friend and self link
			' handlers.
			CSS.Elements.Add("a.user", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSUserColor.SelectedColor) & " !important")}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub txtCSSWhisperColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSWhisperColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			CSS.Elements.Add("span.whisper", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSWhisperColor.SelectedColor))}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

#Region "Joinleave"
	Private Sub txtCSSUserJoinColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSUserJoinColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			' Join lines reuse the success class inside a joinleave container. The descendant
			' selector is more specific than span.success, and together with !important this color
			' beats the general success color for these lines.
			CSS.Elements.Add(".joinleave .success", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSUserJoinColor.SelectedColor) & " !important")}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub txtCSSUserLeaveColor_SelectColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtCSSUserLeaveColor.SelectColor
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			' Leave lines reuse the error class inside joinleave, so they get their own color
			' apart from span.error.
			CSS.Elements.Add(".joinleave .error", New clsCSS.StyleList({New clsCSS.StyleList.Style("color", ColorToRGBA(txtCSSUserLeaveColor.SelectedColor) & " !important")}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub
#End Region
#End Region

#End Region

#Region "Options CSS Events"
#Region "Background Gradient"
	''' <summary>
	''' Produces the same gradient rule as the second-color handler when the alignment changes, but
	''' only while the form is visible. Both bodies must be changed together if the gradient format
	''' changes.
	''' </summary>
	Private Sub cmbCSSBGGradientAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCSSBGGradientAlign.SelectedIndexChanged
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text),
			 Body As clsCSS.ElementList.Element = CSS.Elements.Find("body")

			If String.IsNullOrEmpty(Body.Name) Then
				Body = New clsCSS.ElementList.Element("body", New clsCSS.StyleList)
				CSS.Elements.Add(Body)
			End If

			Body.Styles.Remove("background-position")
			Body.Styles.Remove("background-size")
			Body.Styles.Add("background-color", "black")
			Body.Styles.Add("background-image", "-moz-linear-gradient(" & IIf(cmbCSSBGGradientAlign.SelectedIndex = 0, "top", "left") & ", " & ColorToRGBA(txtCSSBGGradientColor1.SelectedColor) & ", " & ColorToRGBA(txtCSSBGGradientColor2.SelectedColor) & ")")
			Body.Styles.Add("background-repeat", "no-repeat")
			Body.Styles.Add("background-attachment", "fixed")

			txtCSS.Text = CSS.ToString
		End If
	End Sub
#End Region

#Region "Font"
	Private Sub cmbCSSFontFamily_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCSSFontFamily.TextChanged
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			' The combo box text is written verbatim as the body font-family, so an empty or
			' misspelled name reaches the sheet exactly as typed.
			CSS.Elements.Add("body", New clsCSS.StyleList({New clsCSS.StyleList.Style("font-family", cmbCSSFontFamily.Text)}))
			txtCSS.Text = CSS.ToString
		End If
	End Sub

	Private Sub cmbCSSFontSize_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCSSFontSize.TextChanged
		If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
			Dim CSS As New clsCSS(txtCSS.Text)
			CSS.Elements.Add("body", New clsCSS.StyleList({New clsCSS.StyleList.Style("font-size", cmbCSSFontSize.Text)}))
			' Emoticon height is the numeric part of the font size plus 2, followed by the last
			' two characters taken as the unit. For example, "12px" gives Val 12, then 14, then
			' "14px", and "1.5em" gives "3.5em". A one-character entry such as "9" gets no unit
			' and yields "11". A longer entry without a unit, such as "12", yields "1412" because
			' its last two digits are treated as the suffix.
			CSS.Elements.Add("img.emoticon", New clsCSS.StyleList({New clsCSS.StyleList.Style("height", Val(cmbCSSFontSize.Text) + 2 & If(cmbCSSFontSize.Text.Length >= 2, cmbCSSFontSize.Text.Substring(cmbCSSFontSize.Text.Length - 2, 2), ""))}))
			' The sheet is written back once, after both the body and emoticon rules are added, so
			' a single text update carries both changes.
			txtCSS.Text = CSS.ToString
		End If
	End Sub
#End Region
#End Region
End Class

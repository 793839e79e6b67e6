' A profile user control that turns arrays of record strings into per-product tab pages and opens
' links clicked in its text fields. LoadSSHRInfo and LoadW2BNInfo may be called from any thread;
' off the UI thread they re-post themselves with BeginInvoke, so the labels update after the
' caller returns. Each loader reads fixed positions in InfoStrings, adds or removes its tab
' depending on whether any last-game field is filled, and then calls
' tabRecord_SelectedIndexChanged directly. The Load handler picks icon or text tab headers and
' removes every product tab, so a product tab is only present after a loader adds it.
Partial Public Class BNProfile
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' InfoStrings is positional: 0 to 4 fill the normal record, disconnects and last game with its
    ''' time, 5 to 9 the same for ladder, then 10 rating, 11 highest rating and 12 rank, so the
    ''' array needs at least 13 entries.
    ''' </summary>
    Public Sub LoadSSHRInfo(ByVal bReadOnly As Boolean, ByVal InfoStrings() As String)
        ' If the call comes from another thread, the same arguments are queued to the UI thread
        ' and this call returns at once, before any label has changed.
        If txtSex.InvokeRequired Then
            Dim acb As New LoadAccountInfoCallback(AddressOf LoadSSHRInfo)
            Me.BeginInvoke(acb, New Object() {bReadOnly, InfoStrings})
        Else
            ' Both last-game fields empty means no normal or ladder game is on record, so the tab
            ' is hidden and no label is touched.
            If InfoStrings(3) = String.Empty And InfoStrings(8) = String.Empty Then
                If tbsRecord.TabPages.Contains(tabSSHR) Then tbsRecord.TabPages.Remove(tabSSHR)
            Else
                If Not tbsRecord.TabPages.Contains(tabSSHR) Then tbsRecord.TabPages.Add(tabSSHR)

                ' An empty count shows as "0", so wins "12" with empty losses passes {"12", "0"}
                ' to the format string.
                lblSSHRNormalRecord.Text = ResString(ResMan.GetString("lblSSHRNormalRecord.Text"), New String() {IIf(InfoStrings(0) = String.Empty, "0", InfoStrings(0)), IIf(InfoStrings(1) = String.Empty, "0", InfoStrings(1))})
                lblSSHRNormalDisconnects.Text = ResString(ResMan.GetString("lblSSHRNormalDisconnects.Text"), New String() {IIf(InfoStrings(2) = String.Empty, "0", InfoStrings(2))})
                ' A filled last-game field is shortened by TrimTo4 and combined with the time from
                ' index 4, shown as month, two-digit day, year and 24-hour time; an empty field
                ' shows the LAST_NEVER text.
                lblSSHRNormalLastGame.Text = ResString(ResMan.GetString("lblSSHRNormalLastGame.Text"), New String() {IIf(InfoStrings(3) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), New String() {TrimTo4(InfoStrings(3)), FTStrToDate(InfoStrings(4)).ToString("M/dd/yyy HH:mm")}))})

                lblSSHRLadderRecord.Text = ResString(ResMan.GetString("lblSSHRLadderRecord.Text"), New String() {IIf(InfoStrings(5) = String.Empty, "0", InfoStrings(5)), IIf(InfoStrings(6) = String.Empty, "0", InfoStrings(6))})
                lblSSHRLadderDisconnects.Text = ResString(ResMan.GetString("lblSSHRLadderDisconnects.Text"), New String() {IIf(InfoStrings(7) = String.Empty, "0", InfoStrings(7))})
                lblSSHRLadderLastGame.Text = ResString(ResMan.GetString("lblSSHRLadderLastGame.Text"), New String() {IIf(InfoStrings(8) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), New String() {TrimTo4(InfoStrings(8)), FTStrToDate(InfoStrings(9)).ToString("M/dd/yyy HH:mm")}))})

                lblSSHRLadderRatingValue.Text = IIf(InfoStrings(10) = String.Empty, ResMan.GetString("RATING_NONE"), InfoStrings(10))
                ' With no highest rating the label is blanked instead of showing a filled-in
                ' format string.
                lblSSHRLadderRatingHigh.Text = IIf(InfoStrings(11) = String.Empty, String.Empty, ResString(ResMan.GetString("lblSSHRLadderRatingHigh.Text"), New String() {InfoStrings(11)}))
                ' Both an empty rank and "0" count as unranked; otherwise "#" is prefixed, so "17"
                ' shows as "#17".
                lblSSHRLadderRankValue.Text = IIf(InfoStrings(12) = String.Empty Or InfoStrings(12) = "0", ResMan.GetString("RANK_NONE"), "#" & InfoStrings(12))

            End If
            ' Runs whether or not the tab was hidden, with placeholder sender and arguments, so
            ' the view is refreshed after the tab set changes.
            tabRecord_SelectedIndexChanged(New Object, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same positions 0 to 12 as LoadSSHRInfo, plus 13 to 17 for the iron record,
    ''' disconnects, last game and its time, and 18 to 20 for iron rating, highest rating and rank;
    ''' index 16 is always read, and the iron branch reads up to index 20.
    ''' </summary>
    Public Sub LoadW2BNInfo(ByVal bReadOnly As Boolean, ByVal InfoStrings() As String)
        If txtSex.InvokeRequired Then
            Dim acb As New LoadAccountInfoCallback(AddressOf LoadW2BNInfo)
            Me.BeginInvoke(acb, New Object() {bReadOnly, InfoStrings})
        Else
            ' Both W2BN tabs are hidden only when the normal, ladder and iron last-game fields are
            ' all empty.
            If InfoStrings(3) = String.Empty And InfoStrings(8) = String.Empty And InfoStrings(16) = String.Empty Then
                If tbsRecord.TabPages.Contains(tabW2BN) Then tbsRecord.TabPages.Remove(tabW2BN)
                If tbsRecord.TabPages.Contains(tabW2BNIRON) Then tbsRecord.TabPages.Remove(tabW2BNIRON)
            Else
                ' With no iron data at all, the plain W2BN tab is shown; any filled iron field
                ' switches to the iron tab instead, so at most one of the two is ever present.
                If InfoStrings(13) = String.Empty And InfoStrings(14) = String.Empty And InfoStrings(15) = String.Empty And InfoStrings(16) = String.Empty Then
                    If tbsRecord.TabPages.Contains(tabW2BNIRON) Then tbsRecord.TabPages.Remove(tabW2BNIRON)

                    If Not tbsRecord.TabPages.Contains(tabW2BN) Then tbsRecord.TabPages.Add(tabW2BN)

                    lblW2BNNormalRecord.Text = ResString(ResMan.GetString("lblW2BNNormalRecord.Text"), New String() {IIf(InfoStrings(0) = String.Empty, "0", InfoStrings(0)), IIf(InfoStrings(1) = String.Empty, "0", InfoStrings(1))})
                    lblW2BNNormalDisconnects.Text = ResString(ResMan.GetString("lblW2BNNormalDisconnects.Text"), New String() {IIf(InfoStrings(2) = String.Empty, "0", InfoStrings(2))})
                    lblW2BNNormalLastGame.Text = ResString(ResMan.GetString("lblW2BNNormalLastGame.Text"), New String() {IIf(InfoStrings(3) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), New String() {TrimTo4(InfoStrings(3)), FTStrToDate(InfoStrings(4)).ToString("M/dd/yyy HH:mm")}))})

                    lblW2BNLadderRecord.Text = ResString(ResMan.GetString("lblW2BNLadderRecord.Text"), New String() {IIf(InfoStrings(5) = String.Empty, "0", InfoStrings(5)), IIf(InfoStrings(6) = String.Empty, "0", InfoStrings(6))})
                    lblW2BNLadderDisconnects.Text = ResString(ResMan.GetString("lblW2BNLadderDisconnects.Text"), New String() {IIf(InfoStrings(7) = String.Empty, "0", InfoStrings(7))})
                    lblW2BNLadderLastGame.Text = ResString(ResMan.GetString("lblW2BNLadderLastGame.Text"), New String() {IIf(InfoStrings(8) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), New String() {TrimTo4(InfoStrings(8)), FTStrToDate(InfoStrings(9)).ToString("M/dd/yyy HH:mm")}))})

                    lblW2BNLadderRatingValue.Text = IIf(InfoStrings(10) = String.Empty, ResMan.GetString("RATING_NONE"), InfoStrings(10))
                    lblW2BNLadderRatingHigh.Text = IIf(InfoStrings(11) = String.Empty, String.Empty, ResString(ResMan.GetString("lblW2BNLadderRatingHigh.Text"), New String() {InfoStrings(11)}))
                    lblW2BNLadderRankValue.Text = IIf(InfoStrings(12) = String.Empty Or InfoStrings(12) = "0", ResMan.GetString("RANK_NONE"), "#" & InfoStrings(12))

                Else
                    ' The iron tab repeats the normal and ladder labels, so the plain tab is
                    ' removed and the same data is not shown twice.
                    If Not tbsRecord.TabPages.Contains(tabW2BNIRON) Then tbsRecord.TabPages.Add(tabW2BNIRON)
                    If tbsRecord.TabPages.Contains(tabW2BN) Then tbsRecord.TabPages.Remove(tabW2BN)

                    lblW2BNIRONNormalRecord.Text = ResString(ResMan.GetString("lblW2BNIRONNormalRecord.Text"), New String() {IIf(InfoStrings(0) = String.Empty, "0", InfoStrings(0)), IIf(InfoStrings(1) = String.Empty, "0", InfoStrings(1))})
                    lblW2BNIRONNormalDisconnects.Text = ResString(ResMan.GetString("lblW2BNIRONNormalDisconnects.Text"), New String() {IIf(InfoStrings(2) = String.Empty, "0", InfoStrings(2))})
                    lblW2BNIRONNormalLastGame.Text = ResString(ResMan.GetString("lblW2BNIRONNormalLastGame.Text"), New String() {IIf(InfoStrings(3) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), New String() {TrimTo4(InfoStrings(3)), FTStrToDate(InfoStrings(4)).ToString("M/dd/yyy HH:mm")}))})

                    lblW2BNIRONLadderRecord.Text = ResString(ResMan.GetString("lblW2BNIRONLadderRecord.Text"), New String() {IIf(InfoStrings(5) = String.Empty, "0", InfoStrings(5)), IIf(InfoStrings(6) = String.Empty, "0", InfoStrings(6))})
                    lblW2BNIRONLadderDisconnects.Text = ResString(ResMan.GetString("lblW2BNIRONLadderDisconnects.Text"), New String() {IIf(InfoStrings(7) = String.Empty, "0", InfoStrings(7))})
                    lblW2BNIRONLadderLastGame.Text = ResString(ResMan.GetString("lblW2BNIRONLadderLastGame.Text"), New String() {IIf(InfoStrings(8) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), New String() {TrimTo4(InfoStrings(8)), FTStrToDate(InfoStrings(9)).ToString("M/dd/yyy HH:mm")}))})

                    lblW2BNIRONLadderRatingValue.Text = IIf(InfoStrings(10) = String.Empty, ResMan.GetString("RATING_NONE"), InfoStrings(10))
                    lblW2BNIRONLadderRatingHigh.Text = IIf(InfoStrings(11) = String.Empty, String.Empty, ResString(ResMan.GetString("lblW2BNIRONLadderRatingHigh.Text"), New String() {InfoStrings(11)}))
                    lblW2BNIRONLadderRankValue.Text = IIf(InfoStrings(12) = String.Empty Or InfoStrings(12) = "0", ResMan.GetString("RANK_NONE"), "#" & InfoStrings(12))

                    ' The iron section applies the same rules: empty counts become "0", an empty
                    ' last game shows LAST_NEVER, and an empty or "0" rank shows RANK_NONE.
                    lblW2BNIRONRecord.Text = ResString(ResMan.GetString("lblW2BNIRONRecord.Text"), New String() {IIf(InfoStrings(13) = String.Empty, "0", InfoStrings(13)), IIf(InfoStrings(14) = String.Empty, "0", InfoStrings(14))})
                    lblW2BNIRONDisconnects.Text = ResString(ResMan.GetString("lblW2BNIRONDisconnects.Text"), New String() {IIf(InfoStrings(15) = String.Empty, "0", InfoStrings(15))})
                    lblW2BNIRONLastGame.Text = ResString(ResMan.GetString("lblW2BNIRONLastGame.Text"), New String() {IIf(InfoStrings(16) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), New String() {TrimTo4(InfoStrings(16)), FTStrToDate(InfoStrings(17)).ToString("M/dd/yyy HH:mm")}))})

                    lblW2BNIRONRatingValue.Text = IIf(InfoStrings(18) = String.Empty, ResMan.GetString("RATING_NONE"), InfoStrings(18))
                    lblW2BNIRONRatingHigh.Text = IIf(InfoStrings(19) = String.Empty, String.Empty, ResString(ResMan.GetString("lblW2BNIRONRatingHigh.Text"), New String() {InfoStrings(19)}))
                    lblW2BNIRONRankValue.Text = IIf(InfoStrings(20) = String.Empty Or InfoStrings(20) = "0", ResMan.GetString("RANK_NONE"), "#" & InfoStrings(20))

                End If
            End If
            tabRecord_SelectedIndexChanged(New Object, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Shared by the location and sex fields, whose link text may or may not carry a scheme.
    ''' </summary>
    Private Sub txtField_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles txtLocation.LinkClicked, txtSex.LinkClicked
        Dim target As Uri = Nothing
        If Not Uri.TryCreate(e.LinkText, UriKind.Absolute, target) Then
            If Not Uri.TryCreate(Uri.UriSchemeHttp & Uri.SchemeDelimiter & e.LinkText, UriKind.Absolute, target) Then Exit Sub
        End If
        ' Only http, https, ftp and mailto targets reach the shell; any other scheme, such as
        ' file, is dropped silently.
        If target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps OrElse _
           target.Scheme = Uri.UriSchemeFtp OrElse target.Scheme = Uri.UriSchemeMailto Then
            OpenShell(target.AbsoluteUri)
        End If
    End Sub

    Private Sub BNProfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Because of DPI scaling, MUST set the width to 0% on load, but not before
        pnlInfo.ColumnStyles(1).Width = 0
        ' Tag holds "Loading" only while this handler runs and is set back to Nothing at its end.
        Tag = "Loading"

        ' Clearing first makes the icons added below take indices 0 to 4, which the fixed
        ' ImageIndex values depend on.
        imlProducts.Images.Clear()
        ' Only the existence of STAR.png decides between icon and text headers.
        If Not My.Computer.FileSystem.FileExists(Icons_Temp & "\icons\STAR.png") Then
            ' Text headers need wider tabs than the icon headers set in the other branch.
            tbsRecord.ItemSize = New Size(42, 18)
            tabSTAR.Text = "STAR"
            tabSEXP.Text = "SEXP"
            tabJSTR.Text = "JSTR"
            tabSSHR.Text = "SSHR"
            tabW2BN.Text = "W2BN"
            ' Both W2BN tabs carry the same header, since at most one of them is shown at a time.
            tabW2BNIRON.Text = "W2BN"
        Else
            tbsRecord.ItemSize = New Size(35, 20) 'Change tab size if using images
            ' Reading the bytes into a memory stream means the image does not keep the icon file
            ' open, unlike Image.FromFile.
            imlProducts.Images.Add(Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\STAR.png"))))
            imlProducts.Images.Add(Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\SEXP.png"))))
            imlProducts.Images.Add(Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\JSTR.png"))))
            imlProducts.Images.Add(Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\SSHR.png"))))
            imlProducts.Images.Add(Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\W2BN.png"))))
            ' Each index follows the order of the Add calls above (STAR 0, SEXP 1, JSTR 2, SSHR 3,
            ' W2BN 4), so reordering those calls changes the icons; the iron tab reuses index 4.
            tabSTAR.ImageIndex = 0 : tabSTAR.Text = String.Empty
            tabSEXP.ImageIndex = 1 : tabSEXP.Text = String.Empty
            tabJSTR.ImageIndex = 2 : tabJSTR.Text = String.Empty
            tabSSHR.ImageIndex = 3 : tabSSHR.Text = String.Empty
            tabW2BN.ImageIndex = 4 : tabW2BN.Text = String.Empty
            tabW2BNIRON.ImageIndex = 4 : tabW2BNIRON.Text = String.Empty
        End If

        ' Every product tab starts hidden; the SSHR and W2BN tabs come back only when LoadSSHRInfo
        ' or LoadW2BNInfo receives a filled last-game field.
        If tbsRecord.TabPages.Contains(tabSTAR) Then tbsRecord.TabPages.Remove(tabSTAR)
        If tbsRecord.TabPages.Contains(tabSEXP) Then tbsRecord.TabPages.Remove(tabSEXP)
        If tbsRecord.TabPages.Contains(tabJSTR) Then tbsRecord.TabPages.Remove(tabJSTR)
        If tbsRecord.TabPages.Contains(tabSSHR) Then tbsRecord.TabPages.Remove(tabSSHR)
        If tbsRecord.TabPages.Contains(tabW2BN) Then tbsRecord.TabPages.Remove(tabW2BN)
        If tbsRecord.TabPages.Contains(tabW2BNIRON) Then tbsRecord.TabPages.Remove(tabW2BNIRON)

        Tag = Nothing
    End Sub

End Class

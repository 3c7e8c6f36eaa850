Imports Microsoft.Win32

Partial Public Class FS_Installer
    Inherits Form

    ''' <summary>
    ''' Lays out the option panels top to bottom below the compatibility group, each from the y the one
    ''' before returns, and fits the form's height to them. Run it while the form is shown: the panels
    ''' read Visible.
    ''' </summary>
    Private Sub ConfigurePanel(ByVal bCheck As Boolean)
        Dim nY As Integer, nY_Rows As Integer, nX As Integer

        ConfigurePanel_Addons()
        nY = gbCompatibility.Location.Y + gbCompatibility.Height + FontHeight \ 2
        gbCompatibility_Addons.Location = New Point((ClientSize.Width - gbCompatibility_Addons.Width) \ 2, nY)
        nY += gbCompatibility_Addons.Height + FontHeight

        ' the optional scenery header stands above the scenery, static aircraft and lights rows
        lblOptionalScenery.Location = New Point((ClientSize.Width - lblOptionalScenery.Width) \ 2, nY)
        chkSaveAll.Location = New Point(ClientSize.Width - nMARGIN - chkSaveAll.Width, nY)
        ' each panel returns one font height below the top of its last row: a second one clears the row
        nY_Rows = ConfigurePanel_OptionalScenery(bCheck, nY + FontHeight * 2) + FontHeight
        ' without the header there are no rows either, and the next panel moves up
        If lblOptionalScenery.Visible Then nY = nY_Rows

        If CUSTOM_LIGHTS Then
            ConfigurePanel_Lights()
            nX = (ClientSize.Width - (lblLights.Width + 10 + gbLights.Width)) \ 2
            lblLights.Location = New Point(nX, nY + (gbLights.Height - lblLights.Height) \ 2)
            gbLights.Location = New Point(nX + lblLights.Width + 10, nY)
            nY += gbLights.Height + FontHeight
        End If

        nY = ConfigurePanel_CustomAI(bCheck, nY) + FontHeight

        ' Scenery Library, then the closing row
        lblSL_Name.Location = New Point(nMARGIN, nY + (tbSL_Name.Height - lblSL_Name.Height) \ 2)
        tbSL_Name.Location = New Point(lblSL_Name.Location.X + lblSL_Name.Width + FontHeight \ 2, nY)
        tbSL_Name.Width = ClientSize.Width - nMARGIN - tbSL_Name.Location.X
        nY += tbSL_Name.Height + FontHeight \ 2
        chkSL_Update.Location = New Point(nMARGIN, nY)
        chkSL_Backup.Location = New Point(chkSL_Update.Location.X + chkSL_Update.Width + SPACING_CHK, nY)
        nY += chkSL_Update.Height + FontHeight
        chkDelTemp.Location = New Point(nMARGIN, nY + (btnInstall.Height - chkDelTemp.Height) \ 2)
        btnInstall.Location = New Point(ClientSize.Width - nMARGIN - btnInstall.Width, nY)

        ClientSize = New Size(ClientSize.Width, nY + btnInstall.Height + FontHeight)
    End Sub

    Private Function ConfigurePanel_Addons() As Integer
        ' configure the Compatibility panel
        ' return the vertical size of the panel

        Dim nY As Integer = FontHeight, nX As Integer = (ClientSize.Width - (lblCompatibility.Width + 10 + gbCompatibility.Width)) \ 2

        ' centre the compatibility label and its group side by side
        lblCompatibility.Location = New Point(nX, lblCompatibility.Location.Y)
        ' Example: client width 600, label 100 and group 300 give nX = 95, with the group starting
        ' at 205.
        gbCompatibility.Location = New Point(nX + lblCompatibility.Width + 10, gbCompatibility.Location.Y)

        ' radiobuttons are the same location, so display one or the other
        rbDefault.Visible = rbCompatibility_Single.Checked
        rbUT.Visible = rbCompatibility_Single.Checked
        rbPNW.Visible = rbCompatibility_Single.Checked And Not rbFS9.Checked
        rbVanPlus.Visible = rbCompatibility_Single.Checked And bVanPlus
        rbVicPlus.Visible = rbCompatibility_Single.Checked And bVicPlus And (rbFSX.Checked Or rbPv1.Checked)
        rbBCRoads.Visible = rbCompatibility_Single.Checked And bBCRoads And rbFS9.Checked
        rbEVI.Visible = rbCompatibility_Single.Checked And bEVI And rbFS9.Checked

        ' same for checkboxes; toggling radiobuttons' visibility also toggles positions
        chkUT.Visible = rbCompatibility_Multiple.Checked
        chkPNW.Visible = rbCompatibility_Multiple.Checked And Not rbFS9.Checked
        chkVanPlus.Visible = bVanPlus And rbCompatibility_Multiple.Checked And Not rbPv2.Checked
        chkVicPlus.Visible = bVicPlus And rbCompatibility_Multiple.Checked And Not rbPv2.Checked
        chkBCRoads.Visible = bBCRoads And rbCompatibility_Multiple.Checked And rbFS9.Checked
        chkEVI.Visible = bEVI And rbCompatibility_Multiple.Checked And rbFS9.Checked

        ' keep these in sync for positioning
        rbUT.Text = If(rbFS9.Checked, "UT - Can/Aka", "UTX - Canada")
        chkUT.Text = rbUT.Text
        rbVanPlus.Text = If(rbFS9.Checked, "Vancouver+", "Van+ (no PNW)")
        chkVanPlus.Text = rbVanPlus.Text

        nX = Font.Height \ 2
        nY = Font.Height
        If rbCompatibility_Single.Checked Then
            rbDefault.Location = New Point(10, nY)
            nX += rbDefault.Width + SPACING_RB
        End If
        If rbCompatibility_Single.Checked Then
            rbUT.Location = New Point(nX, nY)
        Else
            chkUT.Location = New Point(nX, nY)
        End If
        ' rbUT's width is used in both modes, so chkUT is placed as if it had the same width. The
        ' text copies above keep the two sized alike.
        nX += rbUT.Width + SPACING_RB
        ' Visible reads back true only while the whole parent chain is shown, so this layout must
        ' run with the form visible.
        If rbPNW.Visible Or chkPNW.Visible Then
            If rbCompatibility_Single.Checked Then
                rbPNW.Location = New Point(nX, nY)
            Else
                chkPNW.Location = New Point(nX, nY)
            End If
            nX += rbPNW.Width + SPACING_RB
        End If
        If rbVanPlus.Visible Or chkVanPlus.Visible Then
            If rbCompatibility_Single.Checked Then
                rbVanPlus.Location = New Point(nX, nY)
            Else
                chkVanPlus.Location = New Point(nX, nY)
            End If
            nX += rbVanPlus.Width + SPACING_RB
        End If
        If rbVicPlus.Visible Or chkVicPlus.Visible Then
            If rbCompatibility_Single.Checked Then
                rbVicPlus.Location = New Point(nX, nY)
            Else
                chkVicPlus.Location = New Point(nX, nY)
            End If
            nX += rbVicPlus.Width + SPACING_RB
        End If
        If rbBCRoads.Visible Or chkBCRoads.Visible Then
            If rbCompatibility_Single.Checked Then
                rbBCRoads.Location = New Point(nX, nY)
            Else
                chkBCRoads.Location = New Point(nX, nY)
            End If
            nX += rbBCRoads.Width + SPACING_RB
        End If
        If rbEVI.Visible Or chkEVI.Visible Then
            If rbCompatibility_Single.Checked Then
                rbEVI.Location = New Point(nX, nY)
            Else
                chkEVI.Location = New Point(nX, nY)
            End If
            nX += rbEVI.Width + SPACING_RB
        End If
        ' Drops the SPACING_RB added after the last control and adds 2 for the border. The height
        ' is always three font heights.
        gbCompatibility_Addons.Size = New Size(nX - SPACING_RB + 2, FontHeight * 3)

        Return gbCompatibility_Addons.Height
    End Function

    Private Function ConfigurePanel_Lights() As Integer
        ' configure the Special Lights panel
        ' return the vertical size of the panel

        Dim nY As Integer = FontHeight
        rbLights_Custom.Location = New Point(FontHeight \ 2, nY)
        rbLights_Stock.Location = New Point(rbLights_Custom.Location.X + rbLights_Custom.Width + nMARGIN, nY)
        ' The right padding equals the left indent (half a font height), and the height is three
        ' font heights as in the add-ons panel.
        gbLights.Size = New Size(rbLights_Stock.Location.X + rbLights_Stock.Width + FontHeight \ 2, FontHeight * 3)

        Return gbLights.Height
    End Function


    ''' <summary>
    ''' Returns the next free y position after the scenery rows and any Static AC row, starting from
    ''' nY.
    ''' </summary>
    Private Function ConfigurePanel_OptionalScenery(ByVal bCheck As Boolean, ByVal nY As Integer) As Integer
        ' configure the screen for custom scenery
        ' return the vertical size of the panel to follow

        Dim bSceneryOrStaticAC As Boolean
        Dim i As Integer, nIndex As Integer
        Dim alWidths As New List(Of Integer) ' width of each checkbox

        ' show subheader for "Optional Scenery" if there is scenery, static aircraft or custom lights
        bSceneryOrStaticAC = (SCENERY_1 <> "") Or (STATIC_AC_1 <> "")
        ' Save-all only appears when there is scenery or static aircraft. The subheader also
        ' appears for custom lights alone.
        chkSaveAll.Visible = bSceneryOrStaticAC
        lblOptionalScenery.Visible = bSceneryOrStaticAC Or CUSTOM_LIGHTS
        lblLights.Visible = CUSTOM_LIGHTS
        gbLights.Visible = CUSTOM_LIGHTS
        chkOptionalScenery_1.Visible = SCENERY_1 <> ""
        chkOptionalScenery_2.Visible = SCENERY_2 <> ""
        chkOptionalScenery_3.Visible = SCENERY_3 <> ""
        chkOptionalScenery_4.Visible = SCENERY_4 <> ""
        chkOptionalScenery_5.Visible = SCENERY_5 <> ""
        chkOptionalScenery_6.Visible = SCENERY_6 <> ""
        chkOptionalScenery_7.Visible = SCENERY_7 <> ""
        chkOptionalScenery_8.Visible = SCENERY_8 <> ""
        chkStaticAC_1.Visible = STATIC_AC_1 <> ""
        chkStaticAC_2.Visible = STATIC_AC_2 <> ""
        chkStaticAC_3.Visible = STATIC_AC_3 <> ""
        chkStaticAC_4.Visible = STATIC_AC_4 <> ""
        chkStaticAC_5.Visible = STATIC_AC_5 <> ""
        chkStaticAC_6.Visible = STATIC_AC_6 <> ""
        ' set all visible items to checked if required
        If bCheck Then
            ' A disabled option is left unchecked even when bCheck asks for all of them.
            chkOptionalScenery_1.Checked = chkOptionalScenery_1.Visible And chkOptionalScenery_1.Enabled
            chkOptionalScenery_2.Checked = chkOptionalScenery_2.Visible And chkOptionalScenery_2.Enabled
            chkOptionalScenery_3.Checked = chkOptionalScenery_3.Visible And chkOptionalScenery_3.Enabled
            chkOptionalScenery_4.Checked = chkOptionalScenery_4.Visible And chkOptionalScenery_4.Enabled
            chkOptionalScenery_5.Checked = chkOptionalScenery_5.Visible And chkOptionalScenery_5.Enabled
            chkOptionalScenery_6.Checked = chkOptionalScenery_6.Visible And chkOptionalScenery_6.Enabled
            chkOptionalScenery_7.Checked = chkOptionalScenery_7.Visible And chkOptionalScenery_7.Enabled
            chkOptionalScenery_8.Checked = chkOptionalScenery_8.Visible And chkOptionalScenery_8.Enabled

            chkStaticAC_1.Checked = chkStaticAC_1.Visible And chkStaticAC_1.Enabled
            chkStaticAC_2.Checked = chkStaticAC_2.Visible And chkStaticAC_2.Enabled
            chkStaticAC_3.Checked = chkStaticAC_3.Visible And chkStaticAC_3.Enabled
            chkStaticAC_4.Checked = chkStaticAC_4.Visible And chkStaticAC_4.Enabled
            chkStaticAC_5.Checked = chkStaticAC_5.Visible And chkStaticAC_5.Enabled
            chkStaticAC_6.Checked = chkStaticAC_6.Visible And chkStaticAC_6.Enabled
        End If

        ' get width of each checkbox - holes in the list are width 0
        alWidths.Clear()
        If chkOptionalScenery_1.Visible Then
            alWidths.Add(chkOptionalScenery_1.Width)
        Else
            alWidths.Add(0)
        End If
        If chkOptionalScenery_2.Visible Then
            alWidths.Add(chkOptionalScenery_2.Width)
        Else
            alWidths.Add(0)
        End If
        If chkOptionalScenery_3.Visible Then
            alWidths.Add(chkOptionalScenery_3.Width)
        Else
            alWidths.Add(0)
        End If
        If chkOptionalScenery_4.Visible Then
            alWidths.Add(chkOptionalScenery_4.Width)
        Else
            alWidths.Add(0)
        End If
        If chkOptionalScenery_5.Visible Then
            alWidths.Add(chkOptionalScenery_5.Width)
        Else
            alWidths.Add(0)
        End If
        If chkOptionalScenery_6.Visible Then
            alWidths.Add(chkOptionalScenery_6.Width)
        Else
            alWidths.Add(0)
        End If
        If chkOptionalScenery_7.Visible Then
            alWidths.Add(chkOptionalScenery_7.Width)
        Else
            alWidths.Add(0)
        End If
        If chkOptionalScenery_8.Visible Then
            alWidths.Add(chkOptionalScenery_8.Width)
        Else
            alWidths.Add(0)
        End If
        Dim nBox As Integer, nWidth As Integer, nX As Integer, nRowEnd As Integer
        If alWidths.Count > 0 Then
            ' we have scenery options; divide them up into rows and display
            ' get the total width of the checkboxes and spacing
            nWidth = 0
            For i = 0 To alWidths.Count - 1
                If alWidths.Item(i) > 0 Then nWidth += alWidths.Item(i) + SPACING_CHK
            Next
            nIndex = 0
            ' nWidth shrinks by width plus SPACING_CHK per placed box, so it reaches 0 once every
            ' visible box is placed. Example: visible widths 100 and 80 with spacing 10 start it
            ' at 200.
            Do While nWidth > SPACING_CHK
                ' at least one active checkbox here
                ' nIndex is index of 1st checkbox on this line
                ' find last checkbox to fit on this row
                nRowEnd = SPACING_CHK
                ' Stops at the first visible box that would pass the client width, so each row
                ' holds a run of consecutive boxes. nRowEnd starts at one SPACING_CHK for the left
                ' gap.
                For i = nIndex To alWidths.Count - 1
                    If alWidths.Item(i) > 0 Then
                        If (nRowEnd + alWidths.Item(i) + SPACING_CHK) > ClientSize.Width Then
                            ' not fit
                            Exit For
                        Else
                            ' fits
                            nRowEnd += alWidths.Item(i) + SPACING_CHK
                        End If
                    End If
                Next
                ' nRowEnd is total width of this row; centre the row
                nX = (ClientSize.Width - nRowEnd) \ 2
                ' make nRowEnd point to the right end of the row
                nRowEnd += nX - SPACING_CHK
                ' Each visible box advances nX by its width plus SPACING_CHK, so after the last
                ' box of the row nX equals nRowEnd and the loop stops. The 10-pixel slack only
                ' works while each box plus spacing is at least 10 wide. Example: client 400,
                ' boxes 100 and 80, spacing 10 gives nRowEnd 210, nX 95, then nRowEnd 295; boxes
                ' land at 105 and 215 and nX ends at 295.
                Do While nX <= nRowEnd - 10
                    ' move to next in current line
                    nBox = 0
                    ' nIndex 0 to 7 maps to chkOptionalScenery_1 to _8. The alWidths entries share
                    ' this numbering, which is why hidden boxes keep a 0 entry.
                    If nIndex = 0 Then
                        ' width is spacing + width of current
                        ' Y is fixed
                        If chkOptionalScenery_1.Visible Then
                            chkOptionalScenery_1.Location = New Point(nX + SPACING_CHK, nY)
                            nBox = chkOptionalScenery_1.Width
                        End If
                    ElseIf nIndex = 1 Then
                        If chkOptionalScenery_2.Visible Then
                            chkOptionalScenery_2.Location = New Point(nX + SPACING_CHK, nY)
                            nBox = chkOptionalScenery_2.Width
                        End If
                    ElseIf nIndex = 2 Then
                        If chkOptionalScenery_3.Visible Then
                            chkOptionalScenery_3.Location = New Point(nX + SPACING_CHK, nY)
                            nBox = chkOptionalScenery_3.Width
                        End If
                    ElseIf nIndex = 3 Then
                        If chkOptionalScenery_4.Visible Then
                            chkOptionalScenery_4.Location = New Point(nX + SPACING_CHK, nY)
                            nBox = chkOptionalScenery_4.Width
                        End If
                    ElseIf nIndex = 4 Then
                        If chkOptionalScenery_5.Visible Then
                            chkOptionalScenery_5.Location = New Point(nX + SPACING_CHK, nY)
                            nBox = chkOptionalScenery_5.Width
                        End If
                    ElseIf nIndex = 5 Then
                        If chkOptionalScenery_6.Visible Then
                            chkOptionalScenery_6.Location = New Point(nX + SPACING_CHK, nY)
                            nBox = chkOptionalScenery_6.Width
                        End If
                    ElseIf nIndex = 6 Then
                        If chkOptionalScenery_7.Visible Then
                            chkOptionalScenery_7.Location = New Point(nX + SPACING_CHK, nY)
                            nBox = chkOptionalScenery_7.Width
                        End If
                    Else
                        If chkOptionalScenery_8.Visible Then
                            chkOptionalScenery_8.Location = New Point(nX + SPACING_CHK, nY)
                            nBox = chkOptionalScenery_8.Width
                        End If
                    End If
                    If nBox > 0 Then nBox += SPACING_CHK
                    ' processed this checkbox (if it was ever enabled)
                    nX += nBox
                    nWidth -= nBox
                    ' A hidden entry uses up an index without moving nX, so gaps in the list are
                    ' skipped inside a row. nWidth only drops by visible boxes, so the outer loop
                    ' ends once every visible box is placed.
                    nIndex += 1
                Loop
                nY += FontHeight * 2
            Loop
        End If
        ' Next, the Static AC block
        nX = 0
        ' Only _1's width is counted without a leading gap, and placement below only follows an
        ' unbroken run from _1. STATIC_AC_n must therefore be filled from 1 without holes.
        If chkStaticAC_1.Visible Then nX = chkStaticAC_1.Width
        If chkStaticAC_2.Visible Then nX += SPACING_CHK + chkStaticAC_2.Width
        If chkStaticAC_3.Visible Then nX += SPACING_CHK + chkStaticAC_3.Width
        If chkStaticAC_4.Visible Then nX += SPACING_CHK + chkStaticAC_4.Width
        If chkStaticAC_5.Visible Then nX += SPACING_CHK + chkStaticAC_5.Width
        If chkStaticAC_6.Visible Then nX += SPACING_CHK + chkStaticAC_6.Width

        If nX > 0 Then
            ' Leaves two and a half font heights above the Static AC label.
            nY += FontHeight + FontHeight + FontHeight \ 2
            lblStaticAC.Location = New Point((ClientSize.Width - lblStaticAC.Width) \ 2, nY)
            nY += FontHeight * 2
            nX = (ClientSize.Width - nX) \ 2
            ' Placed without a visibility test, relying on _1 being visible whenever any later box
            ' is.
            chkStaticAC_1.Location = New Point(nX, nY)
            nX += chkStaticAC_1.Width + SPACING_CHK
            If chkStaticAC_2.Visible Then
                chkStaticAC_2.Location = New Point(nX, nY)
                nX += chkStaticAC_2.Width + SPACING_CHK
                If chkStaticAC_3.Visible Then
                    chkStaticAC_3.Location = New Point(nX, nY)
                    nX += chkStaticAC_3.Width + SPACING_CHK
                    If chkStaticAC_4.Visible Then
                        chkStaticAC_4.Location = New Point(nX, nY)
                        nX += chkStaticAC_4.Width + SPACING_CHK
                        If chkStaticAC_5.Visible Then
                            chkStaticAC_5.Location = New Point(nX, nY)
                            nX += chkStaticAC_5.Width + SPACING_CHK
                            If chkStaticAC_6.Visible Then
                                chkStaticAC_6.Location = New Point(nX, nY)
                                nX += chkStaticAC_6.Width + SPACING_CHK
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Leaves one font height below the last row for the next panel.
        Return nY + FontHeight
    End Function

    ''' <summary>
    ''' Returns the next free y position below the AI block and the optional aircraft row, starting
    ''' from nY.
    ''' </summary>
    Private Function ConfigurePanel_CustomAI(ByVal bCheck As Boolean, ByVal nY As Integer) As Integer
        ' configure the screen for custom AI, and custom aircraft if applicable
        ' return the vertical size of the panel to follow

        Dim nX As Integer

        ' first, the AI block
        lblAI.Visible = (CUSTOM_AI_1 <> "") Or AIRCRAFT
        chkCustomAI_1.Visible = CUSTOM_AI_1 <> ""
        chkCustomAI_2.Visible = CUSTOM_AI_2 <> ""
        chkCustomAI_3.Visible = CUSTOM_AI_3 <> ""
        chkCustomAI_4.Visible = CUSTOM_AI_4 <> ""
        chkCustomAI_5.Visible = CUSTOM_AI_5 <> ""
        chkCustomAI_6.Visible = CUSTOM_AI_6 <> ""

        ' set all checkboxes to checked as needed
        If bCheck Then
            chkCustomAI_1.Checked = chkCustomAI_1.Visible
            chkCustomAI_2.Checked = chkCustomAI_2.Visible
            chkCustomAI_3.Checked = chkCustomAI_3.Visible
            chkCustomAI_4.Checked = chkCustomAI_4.Visible
            chkCustomAI_5.Checked = chkCustomAI_5.Visible
            chkCustomAI_6.Checked = chkCustomAI_6.Visible
        End If

        ' if there is an AI block
        If chkCustomAI_1.Visible Or AIRCRAFT Then
            lblAI.Location = New Point((ClientSize.Width - lblAI.Width) \ 2, nY)
            nY += FontHeight + FontHeight
            nX = 0
            ' Same contiguous-from-_1 rule as the Static AC block: a later box is placed only if
            ' every earlier one is visible.
            If chkCustomAI_1.Visible Then nX = chkCustomAI_1.Width
            If chkCustomAI_2.Visible Then nX += SPACING_CHK + chkCustomAI_2.Width
            If chkCustomAI_3.Visible Then nX += SPACING_CHK + chkCustomAI_3.Width
            If chkCustomAI_4.Visible Then nX += SPACING_CHK + chkCustomAI_4.Width
            If chkCustomAI_5.Visible Then nX += SPACING_CHK + chkCustomAI_5.Width
            If chkCustomAI_6.Visible Then nX += SPACING_CHK + chkCustomAI_6.Width
            nX = (ClientSize.Width - nX) \ 2
            chkCustomAI_1.Location = New Point(nX, nY)
            nX += chkCustomAI_1.Width + SPACING_CHK
            If chkCustomAI_2.Visible Then
                chkCustomAI_2.Location = New Point(nX, nY)
                nX += chkCustomAI_2.Width + SPACING_CHK
                If chkCustomAI_3.Visible Then
                    chkCustomAI_3.Location = New Point(nX, nY)
                    nX += chkCustomAI_3.Width + SPACING_CHK
                    If chkCustomAI_4.Visible Then
                        chkCustomAI_4.Location = New Point(nX, nY)
                        nX += chkCustomAI_4.Width + SPACING_CHK
                        If chkCustomAI_5.Visible Then
                            chkCustomAI_5.Location = New Point(nX, nY)
                            nX += chkCustomAI_5.Width + SPACING_CHK
                            If chkCustomAI_6.Visible Then
                                chkCustomAI_6.Location = New Point(nX, nY)
                                nX += chkCustomAI_6.Width + SPACING_CHK
                            End If
                        End If
                    End If
                End If
            End If

            ' set checkboxes checked as needed
            If bCheck Then
                chkCustomAI_1.Checked = NoStaticEquiv(CUSTOM_AI_1) And chkCustomAI_1.Enabled
                chkCustomAI_2.Checked = NoStaticEquiv(CUSTOM_AI_2) And chkCustomAI_2.Enabled
                chkCustomAI_3.Checked = NoStaticEquiv(CUSTOM_AI_3) And chkCustomAI_3.Enabled
                chkCustomAI_4.Checked = NoStaticEquiv(CUSTOM_AI_4) And chkCustomAI_4.Enabled
                chkCustomAI_5.Checked = NoStaticEquiv(CUSTOM_AI_5) And chkCustomAI_5.Enabled
                chkCustomAI_6.Checked = NoStaticEquiv(CUSTOM_AI_6) And chkCustomAI_6.Enabled
            End If

            ' add Aircraft block display if needed
            If AIRCRAFT Then
                nY += FontHeight + FontHeight
                ' The checkbox and the text box are centred vertically on the button's height.
                chkInstallACs.Location = New Point(nMARGIN, nY + (btnPath_AC.Height - chkInstallACs.Height) \ 2)
                btnPath_AC.Location = New Point(ClientSize.Width - nMARGIN - btnPath_AC.Width, nY)
                tbPath_AC.Location = New Point(chkInstallACs.Location.X + chkInstallACs.Width, nY + (btnPath_AC.Height - tbPath_AC.Height) \ 2)
                ' The text box stretches to stop one font height short of the browse button.
                tbPath_AC.Width = btnPath_AC.Location.X - FontHeight - tbPath_AC.Location.X
            End If
        End If
        chkInstallACs.Visible = AIRCRAFT
        tbPath_AC.Visible = AIRCRAFT
        btnPath_AC.Visible = AIRCRAFT
        Return nY + FontHeight
    End Function

    Public Sub ChooseFolder(tbFolder As TextBox, sStart As String, fShowNew As Boolean)
        ' display folder browser starting from sStart and put the newly-selected folder into tbFolder.Text
        Dim FBD As New FolderBrowserDialog, s As String
        ' set current folder name
        FBD.SelectedPath = sStart
        If fShowNew Then FBD.ShowNewFolderButton = True
        If FBD.ShowDialog() = DialogResult.OK Then ' display and let user choose
            s = FBD.SelectedPath
            ' An empty selection leaves the text box unchanged.
            If s <> "" Then tbFolder.Text = s
        End If
        FBD.Dispose()
    End Sub


    ''' <summary>
    ''' Returns "" when nothing is found. When sItem is empty it returns "FOUND" if the key exists.
    ''' </summary>
    Friend Function GetRegItem(sKey As String, sItem As String, fStrip As Boolean, sFile As String, bUninstall As Boolean) As String
        ' look for the key in HKLM or HKCU; return value of the item or empty string

        Dim sWow64 As String = "", sSoft As String, r As RegistryKey, sValue As String = Nothing

        Try
            ' find the key; if FS9, this could be in the Wow64 area
            Do
                ' get the software key name
                If bUninstall Then
                    sSoft = "Software\" & sWow64 & "Microsoft\Windows\CurrentVersion\Uninstall\" & sKey
                ElseIf sKey.StartsWith("Prepar3D v2", StringComparison.OrdinalIgnoreCase) Then
                    ' the current game name pattern
                    sSoft = "Software\" & sWow64 & "Lockheed Martin\" & sKey
                ElseIf sKey.StartsWith("Prepar3D", StringComparison.OrdinalIgnoreCase) Then
                    ' this seems to be the beta period and early release game name pattern
                    sSoft = "Software\" & sWow64 & "LockheedMartin\" & sKey
                Else
                    sSoft = "Software\" & sWow64 & "Microsoft\Microsoft Games\" & sKey
                End If
                ' Hives are tried in this order and the first one that opens wins, even if its
                ' value is missing.
                r = My.Computer.Registry.LocalMachine.OpenSubKey(sSoft)
                If r Is Nothing Then r = My.Computer.Registry.CurrentUser.OpenSubKey(sSoft)
                If r Is Nothing Then r = My.Computer.Registry.Users.OpenSubKey(sSoft)
                If r IsNot Nothing Then
                    ' found a hive
                    If sItem <> "" Then
                        ' looking for a value here
                        sValue = r.GetValue(sItem)
                        If sValue IsNot Nothing Then
                            ' have a path to the desired item
                            ' maybe "\" at the end; remove this
                            If fStrip Then
                                If sValue.EndsWith("\") Then sValue = sValue.Substring(0, sValue.Length - 1)
                            End If
                            ' is the desired file there or not?
                            If sFile <> "" And Not FileExists(sValue & "\" & sFile, False) Then
                                ' not installed - no good.
                                sValue = Nothing
                            End If
                        End If
                    Else
                        ' found the key and not looking for a value
                        sValue = "FOUND"
                    End If
                    r.Close()
                End If
                If sValue Is Nothing Then
                    If sWow64 = "" Then
                        sWow64 = "Wow6432Node\"
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop

            If sValue Is Nothing Then
                sValue = ""
            End If
        Catch ex As System.Exception
            MsgBox("Your access privileges do not include the system registry. If you are not the Administrator, try running as Administrator.")
        End Try
        Return sValue
    End Function

    Private Sub SetVer()
        ' set the version to install (if any) and the AC location (if avail)
        sVer = ""
        ' Only the first checked simulator with a known path applies. If none match, sVer stays ""
        ' and tbPath_AC and sVer_Name keep their old values.
        If rbFS9.Checked And sPath_FS9 <> "" Then
            tbPath_AC.Text = sPath_AC_FS9
            ' sVer is set only for a new install or an update, while sVer_Name is set in every
            ' case.
            If rbNew.Checked Or rbUpdate.Checked Then sVer = VER_FS9
            sVer_Name = VER_FS9
        ElseIf rbFSX.Checked And sPath_FSX <> "" Then
            tbPath_AC.Text = sPath_AC_FSX
            If rbNew.Checked Or rbUpdate.Checked Then sVer = VER_FSX
            sVer_Name = VER_FSX
        ElseIf rbPv1.Checked And sPath_Pv1 <> "" Then
            tbPath_AC.Text = sPath_AC_Pv1
            If rbNew.Checked Or rbUpdate.Checked Then sVer = VER_PV1
            sVer_Name = "P3Dv1"
        ElseIf rbPv2.Checked And sPath_Pv2 <> "" Then
            tbPath_AC.Text = sPath_AC_Pv2
            If rbNew.Checked Or rbUpdate.Checked Then sVer = VER_PV2
            sVer_Name = "P3Dv2"
        End If
    End Sub

    Private Function PathToKeyFileFolder(sPath As String, sKeyFile As String, sTopFolder As String) As String
        ' return the path up to the "top" folder holding the key file, or "" if not found
        ' search is case-independant; a listed path's "/" is read as "\"

        sPath = sPath.Replace("/", "\")
        Dim nX As Integer = sPath.LastIndexOf("\" & sTopFolder & "\scenery\" & sKeyFile, System.StringComparison.OrdinalIgnoreCase)

        If nX >= 0 Then
            ' found the key file under the top folder; return the path to the top folder
            Return sPath.Substring(0, nX + sTopFolder.Length + 1)
        End If
        Return ""
    End Function

End Class

' Rebuilds the settings list view for whichever slide or feature type is being edited. It wipes
' the view, re-creates a fixed set of keyed groups, then walks a long series of independent If
' blocks. Each block whose conditions match the setting type and flags appends one row. A row
' carries a localized label, a Name key, a group, a value subitem fetched through GetSettingValue,
' a tooltip and a Tag naming its editor kind. The Name doubles as the key used to fetch the value,
' so labels can change without touching stored data. For slide settings, one row also depends on a
' tag read from the active PowerPoint presentation for the node selected in TVSelection.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.VisualBasic
Imports System.Net.Mail
Imports TurningPoint.PriteRo

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds every row from scratch on each call, so it can be re-run whenever the selection or a
    ''' flag changes. SettingType picks the broad set of rows. The other flags refine that set:
    ''' advanced adds the custom chart color rows and the ten ranked response rows. FIB adds the
    ''' answer, point and FIBGroup rows for text slides. NumericResponse swaps FIB labels and
    ''' tooltips and adds click-here numeric rows. RespsOnly drops chart presentation rows and
    ''' relabels the value format row. Example: TextSlideSettings with FIB and NumericResponse True
    ''' yields 16 rows, from AnswerValue through CountdownSound.
    ''' </summary>
    Private Sub FillSlideSettings(ByVal advanced As Boolean, ByVal SettingType As SettingTypes, Optional ByVal FIB As Boolean = False, Optional ByVal PR As Boolean = False, Optional ByVal RespsOnly As Boolean = False, Optional ByVal NumericResponse As Boolean = False)
        ' Reused for every row; after each Items.Add, all following property sets apply to the row
        ' just created, so a block must finish configuring its row before the next Add.
        Dim lvi As ListViewItem

        ' BeginUpdate holds off repainting while dozens of rows are added; the matching EndUpdate
        ' at the end of the method must still be reached or the view stays frozen.
        SettingsView.BeginUpdate()
        ' Both items and groups are cleared so the previous selection's rows vanish and the group
        ' set below starts empty on every call.
        SettingsView.Items.Clear()
        SettingsView.Groups.Clear()

        ' Every group is added on each call whatever SettingType is. The keys given here must
        ' match the strings used in the SettingsView.Groups(...) lookups below; a key lookup that
        ' finds no group returns Nothing, which leaves the row ungrouped.
        SettingsView.Groups.Add("AnswerGroup", DISPLAYTEXT("answersettings"))
        SettingsView.Groups.Add("BackupGroup", DISPLAYTEXT("backupsettings"))
        SettingsView.Groups.Add("ChartGroup", DISPLAYTEXT("chartsettings"))
        SettingsView.Groups.Add("CompetitionGroup", DISPLAYTEXT("leaderboardsettings"))
        ' Only the header text changes with NumericResponse; the key stays "FIBGroup", so the FIB
        ' rows below find the group either way.
        If NumericResponse Then
            SettingsView.Groups.Add("FIBGroup", DISPLAYTEXT("Settings-NumericResponse"))
        Else
            SettingsView.Groups.Add("FIBGroup", DISPLAYTEXT("Settings-FIBSettings"))
        End If
        SettingsView.Groups.Add("MiscGroup", DISPLAYTEXT("Settings-Misc"))
        SettingsView.Groups.Add("M2MGroup", DISPLAYTEXT("m2msettings"))
        ' Header is built from a fixed prefix plus a localized word, unlike the other groups,
        ' which take their whole header from one DISPLAYTEXT key.
        SettingsView.Groups.Add("PresvPadGroup", "vPad Presenter " & DISPLAYTEXT("Settings-Settings"))
        SettingsView.Groups.Add("PriorityRankGroup", DISPLAYTEXT("TBar-PriorityRank"))
        SettingsView.Groups.Add("RacingGroup", DISPLAYTEXT("RacingGroup"))
        SettingsView.Groups.Add("RankingGroup", DISPLAYTEXT("rankingsettings"))
        SettingsView.Groups.Add("RespRemindGroup", DISPLAYTEXT("rrsettings"))
        SettingsView.Groups.Add("RespGridGroup", DISPLAYTEXT("gridsettings"))
        SettingsView.Groups.Add("ShowbarGroup", DISPLAYTEXT("showbarsettings"))
        SettingsView.Groups.Add("ResultsGroup", DISPLAYTEXT("resultssettings"))
        SettingsView.Groups.Add("WagerGroup", DISPLAYTEXT("WagerGroup"))

        ' Racing rows appear only for RacingSlideSettings and ignore every flag.
        If SettingType = SettingTypes.RacingSlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("RaceSlideEnd"))
            lvi.Name = ("RaceSlideEnd")
            lvi.Group = SettingsView.Groups("RacingGroup")
            ' This is the only GetSettingValue call in the method with True as the fourth
            ' argument; every other row passes False there.
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", True, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("RaceSlideEndDes")
            ' Each Tag string names the kind of editor for the row ("combo", "text",
            ' "chartcolors", "sound", "numericform"). This method only sets Tag and never reads it
            ' back.
            lvi.Tag = "combo"
        End If

        If SettingType = SettingTypes.RacingSlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("RaceSlideCustomPoints"))
            lvi.Name = ("RaceSlideCustomPoints")
            lvi.Group = SettingsView.Groups("RacingGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("RaceSlideCustomPointsDes")
            lvi.Tag = "text"
        End If

        ' Fastest-responder settings add this single row to the leaderboard group and nothing else
        ' in the method.
        If SettingType = SettingTypes.FastestRespondersSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("Settings-IncludeAllFastest"))
            lvi.Name = ("IncludeAllFastest")
            lvi.Group = SettingsView.Groups("CompetitionGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("Settings-IncludeAllFastestDes")
            lvi.Tag = "combo"
        End If

        ' RespsOnly hides the chart label row, which describes chart presentation rather than
        ' responses.
        If Not RespsOnly Then
            If SettingType = SettingTypes.AnswerSettings Then
                lvi = SettingsView.Items.Add(DISPLAYTEXT("ChartLabel"))
                lvi.Name = ("ChartLabel")
                lvi.Group = SettingsView.Groups("AnswerGroup")
                ' Inside this branch SettingType already equals AnswerSettings, so passing the
                ' enum member directly gives the same value as passing SettingType.
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.AnswerSettings, False))
                lvi.ToolTipText = DISPLAYTEXT("ChartLabelDes")
                lvi.Tag = "text"
            End If
        End If

        ' AnswerValue is shown for answer settings and for text slides with FIB set. Or and And
        ' here evaluate both sides, which is harmless because each side is a plain comparison.
        If (SettingType = SettingTypes.AnswerSettings) Or ((SettingType = SettingTypes.TextSlideSettings) And FIB) Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("AnswerValue"))
            lvi.Name = ("AnswerValue")
            lvi.Group = SettingsView.Groups("AnswerGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            ' The tooltip is chosen by slide type, so a text slide reaching this block gets the
            ' FIB wording and answer settings get the general one.
            If SettingType = SettingTypes.TextSlideSettings Then
                lvi.ToolTipText = DISPLAYTEXT("AnswerValueFIBDes")
            Else
                lvi.ToolTipText = DISPLAYTEXT("AnswerValueDes")
            End If
            lvi.Tag = "combo"
        End If

        ' Chart color scheme selection applies only to ordinary slide settings that show a chart,
        ' hence the RespsOnly guard.
        If Not RespsOnly Then
            If SettingType = SettingTypes.SlideSettings Then
                lvi = SettingsView.Items.Add(DISPLAYTEXT("ChartColors"))
                lvi.Name = ("ChartColors")
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("ChartColorsDes")
                lvi.Tag = "combo"
            End If
        End If

        ' The whole slide-settings chart block: twelve custom color rows when advanced and not
        ' RespsOnly, then the chart labels row when not RespsOnly.
        If SettingType = SettingTypes.SlideSettings Then
            If advanced AndAlso Not RespsOnly Then
                ' Each of the twelve color rows below repeats the same steps. Fetch the stored
                ' value as text, turn it into a swatch background, choose a readable text color,
                ' then replace the text with R,G,B. The rows differ only in label and in the
                ' one-character prefix of the Name key.
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 1")
                lvi.Name = ("1CustomChartColor")
                ' Without turning this off, the ListView applies the item's own style to all
                ' subitems and ignores the per-subitem BackColor and ForeColor set below, so the
                ' swatch would not show.
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                ' The stored value must be an integer string: the next lines parse it with CInt.
                ' An empty or non-numeric value throws InvalidCastException here and stops the
                ' whole rebuild, since nothing in this method catches it.
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                ' Color.FromArgb(Int32) unpacks the signed value as 0xAARRGGBB, so a fully opaque
                ' color arrives as a negative integer.
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                ' ToArgb returns the packed signed value, so fully opaque colors compare by their
                ' negative totals, which depend mostly on the red byte. White gives -1, passes the
                ' test and gets black text. Black gives -16777216, fails and gets white text. Pure
                ' red gives -65536 (black text), and pure blue gives -16776961 (white text). A
                ' value of exactly 0 is forced to white text.
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                ' The right-hand side is evaluated in full before assignment, so all three CInt
                ' calls still read the original integer text. Example: "-16777216" becomes
                ' "0,0,0". The alpha byte is dropped from the shown text, although the swatch
                ' background keeps the full color.
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                ' Rows added only in advanced mode are all drawn in DarkRed in this method, which
                ' marks them apart from the basic rows.
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                ' "chartcolors" sets these twelve rows apart from the plain combo and text rows.
                lvi.Tag = "chartcolors"

                lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 2")
                lvi.Name = ("2CustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"

                lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 3")
                lvi.Name = ("3CustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"

                lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 4")
                lvi.Name = ("4CustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"

                lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 5")
                lvi.Name = ("5CustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"

                lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 6")
                lvi.Name = ("6CustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"

                lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 7")
                lvi.Name = ("7CustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"

                lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 8")
                lvi.Name = ("8CustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"

                lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 9")
                lvi.Name = ("9CustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"

                lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 10")
                ' The tenth color keeps the label " 10" but uses key prefix "0", so every custom
                ' color key is one character followed by "CustomChartColor".
                lvi.Name = ("0CustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"


                ' For Russian the label joins the two localized words with " - " instead of a
                ' single space; every other language uses the space.
                If m_eLangSelection = LangSelection.Russian Then
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " - " & DISPLAYTEXT("Colors-Correct"))
                Else
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " " & DISPLAYTEXT("Colors-Correct"))
                End If
                ' The correct-answer and incorrect-answer colors use letter prefixes "C" and "I"
                ' in place of digits, but they go through exactly the same parse and contrast
                ' steps as colors 1 to 10.
                lvi.Name = ("CCustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"


                If m_eLangSelection = LangSelection.Russian Then
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " - " & DISPLAYTEXT("Colors-Incorrect"))
                Else
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " " & DISPLAYTEXT("Colors-Incorrect"))
                End If
                lvi.Name = ("ICustomChartColor")
                lvi.UseItemStyleForSubItems = False
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingTypes.SlideSettings, False))
                lvi.SubItems.Item(1).BackColor = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text))
                If lvi.SubItems.Item(1).BackColor.ToArgb >= -8000000 AndAlso lvi.SubItems.Item(1).BackColor.ToArgb <> 0 Then 'make sure the text color is visible
                    lvi.SubItems.Item(1).ForeColor = Color.Black
                Else
                    lvi.SubItems.Item(1).ForeColor = Color.White
                End If
                lvi.SubItems.Item(1).Text = Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvi.SubItems.Item(1).Text)).B.ToString
                lvi.ForeColor = Color.DarkRed
                lvi.ToolTipText = DISPLAYTEXT("Settings-TTipCustColor")
                lvi.Tag = "chartcolors"

            End If

            ' This sits inside the SlideSettings block, so the inner SlideSettings test always
            ' passes here; only the RespsOnly check changes the outcome.
            If Not RespsOnly Then
                If SettingType = SettingTypes.SlideSettings Then
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("ChartLabels"))
                    lvi.Name = "ChartLabels"
                    lvi.Group = SettingsView.Groups("ChartGroup")
                    lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                    lvi.ToolTipText = DISPLAYTEXT("ChartLabelsDes")
                    lvi.Tag = "combo"
                End If
            End If
        End If

        If SettingType = SettingTypes.SlideSettings Then
            ' IIf evaluates both DISPLAYTEXT calls whatever RespsOnly is and returns Object. The
            ' row keeps Name "ChartValueFormat" in both modes, so the same stored value is read
            ' under either label.
            lvi = SettingsView.Items.Add(IIf(RespsOnly, DISPLAYTEXT("RespOnlyPercFormat"), DISPLAYTEXT("ChartValueFormat")))
            lvi.Name = ("ChartValueFormat")
            ' The Group comes from IIf as Object and relies on late-bound conversion to
            ' ListViewGroup. With RespsOnly the row moves to ResultsGroup, because ChartGroup gets
            ' no other rows in that mode.
            lvi.Group = IIf(RespsOnly, SettingsView.Groups("ResultsGroup"), SettingsView.Groups("ChartGroup"))
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = IIf(RespsOnly, DISPLAYTEXT("RespOnlyPercFormatDes"), DISPLAYTEXT("ChartValueFormatDes"))
            lvi.Tag = "combo"
        End If

        If Not RespsOnly Then
            If SettingType = SettingTypes.SlideSettings Then
                ' ReviewOnly is a chart-presentation row, so it is hidden when RespsOnly is set.
                lvi = SettingsView.Items.Add(DISPLAYTEXT("ReviewOnly"))
                lvi.Name = "ReviewOnly"
                lvi.Group = SettingsView.Groups("ChartGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("ReviewOnlyDes")
                lvi.Tag = "combo"
            End If
        End If

        If SettingType = SettingTypes.SlideSettings Then
            ' AllowDuplicates is shown for every slide-settings call, whatever the flags.
            lvi = SettingsView.Items.Add(DISPLAYTEXT("AllowDuplicates"))
            lvi.Name = "AllowDuplicates"
            lvi.Group = SettingsView.Groups("MiscGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("AllowDuplicatesDes")
            lvi.Tag = "combo"
        End If

        If SettingType = SettingTypes.SlideSettings Then
            ' The slide index is the text of the selected tree node up to its first space. For
            ' example, "3 Question" gives Substring(0, 1) = "3", and Val yields slide 3. A node
            ' text with no space makes IndexOf return -1, and Substring then throws. The Anonymous
            ' row is left out only when the slide's "TeamAssign" tag is the exact string "True".
            If PPApp.ActivePresentation.Slides(Val(TVSelection.SelectedNode.Text.Substring(0, TVSelection.SelectedNode.Text.IndexOf(" ")))).Tags("TeamAssign") <> "True" Then
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Settings-Anonymous"))
                lvi.Name = "Anonymous"
                lvi.Group = SettingsView.Groups("MiscGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("Settings-AnonymousDes")
                lvi.Tag = "combo"
            End If
        End If

        ' CorrectPointValue appears for slide settings and for FIB text slides, matching the
        ' IncorrectPointValue and SpeedScoring conditions further down.
        If SettingType = SettingTypes.SlideSettings Or ((SettingType = SettingTypes.TextSlideSettings) And FIB) Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("CorrectPointValue"))
            lvi.Name = ("CorrectPointValue")
            lvi.Group = SettingsView.Groups("MiscGroup")
            ' Unlike most rows, the fetched value passes through LTrimZeros before display;
            ' IncorrectPointValue below does the same.
            lvi.SubItems.Add(LTrimZeros(GetSettingValue(lvi.Name, False, "", False, SettingType, False)))
            lvi.ToolTipText = DISPLAYTEXT("CorrectPointValueDes")
            lvi.Tag = "text"
        End If

        ' Demographic is offered only for ordinary slide settings.
        If SettingType = SettingTypes.SlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("Demographic"))
            lvi.Name = "Demographic"
            lvi.Group = SettingsView.Groups("MiscGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("DemographicDes")
            lvi.Tag = "combo"
        End If

        ' Both branches give the row the Name "FIBDisplayKeywords", so numeric and keyword slides
        ' share one stored setting and differ only in label and tooltip.
        If SettingType = SettingTypes.TextSlideSettings Then
            If FIB Then
                If NumericResponse Then
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("NRDisplayAccVal"))
                    lvi.ToolTipText = DISPLAYTEXT("NRDisplayAccValDesc")
                Else
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("FIBDisplayKeywords"))
                    lvi.ToolTipText = DISPLAYTEXT("FIBDisplayKeywordsDes")
                End If
                lvi.Name = "FIBDisplayKeywords"
                lvi.Group = SettingsView.Groups("FIBGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.Tag = "combo"
            End If
        End If

        ' The label is the same in both modes; only the tooltip follows NumericResponse.
        If SettingType = SettingTypes.TextSlideSettings Then
            If FIB Then
                lvi = SettingsView.Items.Add(DISPLAYTEXT("FIBDisplayResults"))
                If NumericResponse Then
                    lvi.ToolTipText = DISPLAYTEXT("NRDisplayResultsDesc")
                Else
                    lvi.ToolTipText = DISPLAYTEXT("FIBDisplayResultsDes")
                End If
                lvi.Name = "FIBDisplayResults"
                lvi.Group = SettingsView.Groups("FIBGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.Tag = "combo"
            End If
        End If

        ' FIBIncludeOther shows for any FIB text slide, numeric or not.
        If SettingType = SettingTypes.TextSlideSettings Then
            If FIB Then
                lvi = SettingsView.Items.Add(DISPLAYTEXT("FIBIncludeOther"))
                lvi.Name = "FIBIncludeOther"
                lvi.Group = SettingsView.Groups("FIBGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("FIBIncludeOtherDes")
                lvi.Tag = "combo"
            End If
        End If

        ' In numeric mode the correct answer row reuses the Name "Keywords" but shows a click-here
        ' prompt instead of a stored value, with Tag "numericform". The text-mode Keywords row
        ' below requires Not NumericResponse, so at most one row with that Name exists.
        If SettingType = SettingTypes.TextSlideSettings Then
            If FIB Then
                If NumericResponse Then
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("NRCorrectAnswer"))
                    lvi.Name = "Keywords"
                    lvi.Group = SettingsView.Groups("MiscGroup")
                    lvi.SubItems.Add(DISPLAYTEXT("Settings-ClickHere"))
                    lvi.ToolTipText = DISPLAYTEXT("NRCorrectAnswerDesc")
                    lvi.Tag = "numericform"
                End If
            End If
        End If

        ' Same condition as the CorrectPointValue row, written with AndAlso; both sides are plain
        ' comparisons, so the result matches the Or/And form.
        If SettingType = SettingTypes.SlideSettings Or (SettingType = SettingTypes.TextSlideSettings AndAlso FIB) Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("IncorrectPointValue"))
            lvi.Name = ("IncorrectPointValue")
            lvi.Group = SettingsView.Groups("MiscGroup")
            lvi.SubItems.Add(LTrimZeros(GetSettingValue(lvi.Name, False, "", False, SettingType, False)))
            lvi.ToolTipText = DISPLAYTEXT("IncorrectPointValueDes")
            lvi.Tag = "text"
        End If

        ' The free-text Keywords row is for non-numeric FIB only and places it in MiscGroup, the
        ' same group as the numeric variant above.
        If SettingType = SettingTypes.TextSlideSettings Then
            If FIB Then
                If Not NumericResponse Then
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("Keywords"))
                    lvi.Name = "Keywords"
                    lvi.Group = SettingsView.Groups("MiscGroup")
                    lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                    lvi.ToolTipText = DISPLAYTEXT("KeywordsDes")
                    lvi.Tag = "text"
                End If
            End If
        End If

        ' MultiRespDivisor is offered only for ordinary slide settings.
        If SettingType = SettingTypes.SlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("MultiRespDivisor"))
            lvi.Name = "MultiRespDivisor"
            lvi.Group = SettingsView.Groups("MiscGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("MultiRespDivisorDes")
            lvi.Tag = "combo"
        End If

        ' The label stays fixed and only the tooltip follows NumericResponse, as with
        ' FIBDisplayResults.
        If SettingType = SettingTypes.TextSlideSettings Then
            If FIB Then
                lvi = SettingsView.Items.Add(DISPLAYTEXT("FIBNumResults"))
                If NumericResponse Then
                    lvi.ToolTipText = DISPLAYTEXT("NRNumResultsDes")
                Else
                    lvi.ToolTipText = DISPLAYTEXT("FIBNumResultsDes")
                End If
                lvi.Name = "FIBNumResults"
                lvi.Group = SettingsView.Groups("FIBGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.Tag = "combo"
            End If
        End If

        ' NRMinimum and NRMaximum use the same click-here placeholder and "numericform" Tag as the
        ' numeric correct answer row. No stored value is fetched for them here.
        If SettingType = SettingTypes.TextSlideSettings Then
            If FIB Then
                If NumericResponse Then
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("NRRangeMinimum"))
                    lvi.Name = "NRMinimum"
                    lvi.Group = SettingsView.Groups("FIBGroup")
                    lvi.SubItems.Add(DISPLAYTEXT("Settings-ClickHere"))
                    lvi.ToolTipText = DISPLAYTEXT("NRRangeMinimumDesc")
                    lvi.Tag = "numericform"
                End If
            End If
        End If

        If SettingType = SettingTypes.TextSlideSettings Then
            If FIB Then
                If NumericResponse Then
                    lvi = SettingsView.Items.Add(DISPLAYTEXT("NRRangeMaximum"))
                    lvi.Name = "NRMaximum"
                    lvi.Group = SettingsView.Groups("FIBGroup")
                    lvi.SubItems.Add(DISPLAYTEXT("Settings-ClickHere"))
                    lvi.ToolTipText = DISPLAYTEXT("NRRangeMaximumDesc")
                    lvi.Tag = "numericform"
                End If
            End If
        End If

        ' The trailing Or RespsOnly shows Title for any setting type once RespsOnly is set. For
        ' example, AnswerSettings with RespsOnly still gets AnswerValue and Title.
        If SettingType = SettingTypes.SlideSettings Or SettingType = SettingTypes.M2MSlideSettings Or SettingType = SettingTypes.TextSlideSettings Or RespsOnly Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("Title"))
            lvi.Name = "Title"
            lvi.Group = SettingsView.Groups("MiscGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("TitleDes")
            lvi.Tag = "text"
        End If

        ' HasResponses covers the three slide kinds but, unlike Title, is not widened by
        ' RespsOnly.
        If SettingType = SettingTypes.SlideSettings Or SettingType = SettingTypes.M2MSlideSettings Or SettingType = SettingTypes.TextSlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("HasResponses"))
            lvi.Name = "HasResponses"
            lvi.Group = SettingsView.Groups("MiscGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("HasResponsesDes")
            lvi.Tag = "combo"
        End If

        ' Within MiscGroup, rows appear in the order these blocks run unless the view sorts, so
        ' moving a block changes where its row lands.
        If SettingType = SettingTypes.SlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("NumResponses"))
            lvi.Name = "NumResponses"
            lvi.Group = SettingsView.Groups("MiscGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("NumResponsesDes")
            lvi.Tag = "combo"
        End If


        ' Speed scoring follows the same slide and FIB condition as the point value rows.
        If SettingType = SettingTypes.SlideSettings Or (SettingType = SettingTypes.TextSlideSettings AndAlso FIB) Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("SpeedScoring"))
            lvi.Name = "SpeedScoring"
            lvi.Group = SettingsView.Groups("MiscGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("SpeedScoringDes")
            lvi.Tag = "combo"
        End If

        ' ZeroBased is the only MiscGroup row shared with WagerSlideSettings.
        If SettingType = SettingTypes.SlideSettings OrElse SettingType = SettingTypes.WagerSlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("ZeroBased"))
            lvi.Name = "ZeroBased"
            lvi.Group = SettingsView.Groups("MiscGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("ZeroBasedDes")
            lvi.Tag = "combo"
        End If

        ' The priority-rank switch shows for every slide-settings call. The ten ranked response
        ' rows below need advanced as well.
        If SettingType = SettingTypes.SlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("EnablePR"))
            lvi.Name = "EnablePR"
            lvi.Group = SettingsView.Groups("PriorityRankGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("EnablePRDes")
            lvi.Tag = "combo"
        End If

        ' Ten response rows, keyed "Response1" to "Response10", all share one tooltip key. They
        ' are text-edited and DarkRed like the other advanced-only rows, and, unlike the custom
        ' colors, they are not hidden by RespsOnly.
        If SettingType = SettingTypes.SlideSettings Then
            If advanced Then
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Response1"))
                lvi.Name = "Response1"
                lvi.Group = SettingsView.Groups("PriorityRankGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("PRResponseDes")
                lvi.ForeColor = Color.DarkRed
                lvi.Tag = "text"
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Response2"))
                lvi.Name = "Response2"
                lvi.Group = SettingsView.Groups("PriorityRankGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("PRResponseDes")
                lvi.ForeColor = Color.DarkRed
                lvi.Tag = "text"
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Response3"))
                lvi.Name = "Response3"
                lvi.Group = SettingsView.Groups("PriorityRankGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("PRResponseDes")
                lvi.ForeColor = Color.DarkRed
                lvi.Tag = "text"
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Response4"))
                lvi.Name = "Response4"
                lvi.Group = SettingsView.Groups("PriorityRankGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("PRResponseDes")
                lvi.ForeColor = Color.DarkRed
                lvi.Tag = "text"
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Response5"))
                lvi.Name = "Response5"
                lvi.Group = SettingsView.Groups("PriorityRankGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("PRResponseDes")
                lvi.ForeColor = Color.DarkRed
                lvi.Tag = "text"
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Response6"))
                lvi.Name = "Response6"
                lvi.Group = SettingsView.Groups("PriorityRankGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("PRResponseDes")
                lvi.ForeColor = Color.DarkRed
                lvi.Tag = "text"
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Response7"))
                lvi.Name = "Response7"
                lvi.Group = SettingsView.Groups("PriorityRankGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("PRResponseDes")
                lvi.ForeColor = Color.DarkRed
                lvi.Tag = "text"
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Response8"))
                lvi.Name = "Response8"
                lvi.Group = SettingsView.Groups("PriorityRankGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("PRResponseDes")
                lvi.ForeColor = Color.DarkRed
                lvi.Tag = "text"
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Response9"))
                lvi.Name = "Response9"
                lvi.Group = SettingsView.Groups("PriorityRankGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("PRResponseDes")
                lvi.ForeColor = Color.DarkRed
                lvi.Tag = "text"
                lvi = SettingsView.Items.Add(DISPLAYTEXT("Response10"))
                lvi.Name = "Response10"
                lvi.Group = SettingsView.Groups("PriorityRankGroup")
                lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
                lvi.ToolTipText = DISPLAYTEXT("PRResponseDes")
                lvi.ForeColor = Color.DarkRed
                lvi.Tag = "text"
            End If
        End If

        ' PollingCycle is the only row placed in M2MGroup.
        If SettingType = SettingTypes.M2MSlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("PollingCycle"))
            lvi.Name = "PollingCycle"
            lvi.Group = SettingsView.Groups("M2MGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("PollingCycleDes")
            lvi.Tag = "combo"
        End If

        ' The timer rows (auto advance, countdown seconds, countdown sound) share one condition:
        ' slide, text or wager settings.
        If SettingType = SettingTypes.SlideSettings Or SettingType = SettingTypes.TextSlideSettings OrElse SettingType = SettingTypes.WagerSlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("AutoAdvance"))
            lvi.Name = "AutoAdvance"
            lvi.Group = SettingsView.Groups("RespRemindGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("AutoAdvanceDes")
            lvi.Tag = "combo"
        End If

        ' Countdown seconds is typed in as text rather than picked from a combo.
        If SettingType = SettingTypes.SlideSettings Or SettingType = SettingTypes.TextSlideSettings OrElse SettingType = SettingTypes.WagerSlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("CountdownSeconds"))
            lvi.Name = "CountdownSeconds"
            lvi.Group = SettingsView.Groups("RespRemindGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("CountdownSecondsDes")
            lvi.Tag = "text"
        End If

        ' The "sound" Tag gives this row an editor kind of its own, distinct from combo and text.
        If SettingType = SettingTypes.SlideSettings Or SettingType = SettingTypes.TextSlideSettings OrElse SettingType = SettingTypes.WagerSlideSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("CountdownSound"))
            lvi.Name = "CountdownSound"
            lvi.Group = SettingsView.Groups("RespRemindGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("CountdownSoundDes")
            lvi.Tag = "sound"
        End If

        ' Both leaderboard types share AccumulatePoints; the next two blocks add the count row
        ' that fits each type.
        If SettingType = SettingTypes.PartLeaderboardSettings Or SettingType = SettingTypes.TeamLeaderboardSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("AccumulatePoints"))
            lvi.Name = "AccumulatePoints"
            lvi.Group = SettingsView.Groups("CompetitionGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("AccumulatePointsDes")
            lvi.Tag = "combo"
        End If

        ' Participant leaderboards get the participant count row.
        If SettingType = SettingTypes.PartLeaderboardSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("ParticipantsInLeaderboard"))
            lvi.Name = "ParticipantsInLeaderboard"
            lvi.Group = SettingsView.Groups("CompetitionGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("ParticipantsInLeaderboardDes")
            lvi.Tag = "combo"
        End If

        ' Team leaderboards get the team count row instead.
        If SettingType = SettingTypes.TeamLeaderboardSettings Then
            lvi = SettingsView.Items.Add(DISPLAYTEXT("TeamsInLeaderboard"))
            lvi.Name = "TeamsInLeaderboard"
            lvi.Group = SettingsView.Groups("CompetitionGroup")
            lvi.SubItems.Add(GetSettingValue(lvi.Name, False, "", False, SettingType, False))
            lvi.ToolTipText = DISPLAYTEXT("TeamsInLeaderboardDes")
            lvi.Tag = "combo"
        End If

        ' Ends the BeginUpdate batch so the view repaints once with all rows and groups in place.
        SettingsView.EndUpdate()
        ' DoEvents processes pending window messages so the rebuilt list paints before control
        ' returns to the caller. It can also let other queued UI events run at this point.
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Class 'frmSettings
End Namespace

Imports TurningPoint.ControlModule

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the whole settings list each time it is called, so it can be called again, for
    ''' example when the advanced flag changes, without leaving duplicate rows or groups. Each row
    ''' has two columns: the localized label in Text and the current value in SubItems(1). When
    ''' advanced is False, only the basic rows are added. Rows added under advanced are drawn in
    ''' dark red.
    ''' </summary>
    Private Sub FillPresSettings(ByVal advanced As Boolean, ByVal SettingType As SettingTypes)
        ' BeginUpdate stops the list from repainting after each of the many Add calls below. It is
        ' paired with EndUpdate at the end of the method, and the list stays frozen until that
        ' call runs.
        SettingsView.BeginUpdate()
        ' Both collections are emptied so that a repeated call starts from an empty list, and the
        ' group lookups by key below cannot find a group left over from an earlier call.
        SettingsView.Items.Clear()
        ' Items are cleared first, so by the time the groups are removed, no row is left in the
        ' list that still belongs to one of them. The list is empty of both rows and groups before
        ' the first Groups.Add below.
        SettingsView.Groups.Clear()

        ' The keys given here are the strings that rows look up below with
        ' SettingsView.Groups(key). A key spelled differently there finds no group, and that row
        ' appears outside any group. Groups appear on screen in the order of these Add calls, not
        ' in the order rows are added.
        SettingsView.Groups.Add("AnswerGroup", CType(DISPLAYTEXT("answersettings"), String))
        ' BackupGroup takes three rows in this order: BackupMaintenance, BackupSessions and
        ' RealTimeBackupPath. With advanced False the group is still created, but no row is
        ' assigned to it.
        SettingsView.Groups.Add("BackupGroup", CType(DISPLAYTEXT("backupsettings"), String))
        ' ChartGroup gets five rows in both modes. With advanced True it gets fourteen more:
        ' twelve colour rows plus ResetCharts and ReviewOnly. That makes it the largest group in
        ' advanced mode except RespGridGroup.
        SettingsView.Groups.Add("ChartGroup", CType(DISPLAYTEXT("chartsettings"), String))
        ' The key CompetitionGroup is paired with the leaderboardsettings header. It collects five
        ' rows: DefaultNumTeams, IncludeNonResponders, MaxResponders, ParticipantsInLeaderboard
        ' and TeamsInLeaderboard. The four race rows go to RacingGroup instead.
        SettingsView.Groups.Add("CompetitionGroup", CType(DISPLAYTEXT("leaderboardsettings"), String))
        ' FIBGroup takes four rows, all with the combo Tag. None of them depends on advanced, so
        ' this group looks the same in both modes.
        SettingsView.Groups.Add("FIBGroup", CType(DISPLAYTEXT("Settings-FIBSettings"), String))
        ' MiscGroup holds both basic and advanced rows. BackupGroup, M2MGroup, PriorityRankGroup,
        ' RankingGroup and RespGridGroup receive rows only when advanced is True.
        SettingsView.Groups.Add("MiscGroup", CType(DISPLAYTEXT("Settings-Misc"), String))
        ' M2MGroup receives a single row, PollingCycle, and only when advanced is True.
        SettingsView.Groups.Add("M2MGroup", CType(DISPLAYTEXT("m2msettings"), String))
        SettingsView.Groups.Add("PresvPadGroup", CType(DISPLAYTEXT("pvpadsettings"), String))
        ' PriorityRankGroup receives the ten rows Response1 to Response10. All ten come from one
        ' advanced block, so the group holds either all of them or none.
        SettingsView.Groups.Add("PriorityRankGroup", CType(DISPLAYTEXT("TBar-PriorityRank"), String))
        ' RankingGroup receives the four Bubble rows. Each one is added in its own advanced block.
        SettingsView.Groups.Add("RankingGroup", CType(DISPLAYTEXT("rankingsettings"), String))
        ' Here the header text key and the group key are the same string, RacingGroup. For every
        ' other group added here, the two strings differ.
        SettingsView.Groups.Add("RacingGroup", CType(DISPLAYTEXT("RacingGroup"), String))
        ' RespRemindGroup gets eight rows and none of them is advanced. GridStyle is among them,
        ' so it is filed here rather than under RespGridGroup.
        SettingsView.Groups.Add("RespRemindGroup", CType(DISPLAYTEXT("rrsettings"), String))
        ' RespGridGroup gets fifteen rows, all advanced. Six of them are colour rows with the
        ' color Tag, whose value text goes through CInt.
        SettingsView.Groups.Add("RespGridGroup", CType(DISPLAYTEXT("gridsettings"), String))
        ' ShowbarGroup is added last. Its three rows are also the last rows added, so it ends the
        ' list both on screen and in the Items collection.
        SettingsView.Groups.Add("ShowbarGroup", CType(DISPLAYTEXT("showbarsettings"), String))

        ' curitem is reused for every row. Each block sets Name before calling GetSettingValue
        ' because the setting is looked up by curitem.Name, so Name must be assigned first.
        Dim curitem As ListViewItem
        ' In every block, Text is the localized label, Name is the stored setting key, and Tag is
        ' the edit style for the row. The label key and the setting key usually match but not
        ' always, so rename Name only together with the stored setting.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("AnswerBulletType"))
        ' Name is also the key that the ListView item collection uses for Items(key), ContainsKey
        ' and Find. Besides naming the stored setting, it therefore lets this row be reached by
        ' that string. Two rows with the same Name would make such a lookup return only one of
        ' them.
        curitem.Name = "AnswerBulletType"
        ' This is the only row that passes True as the last GetSettingValue argument. Keep that in
        ' mind before copying this block as a template for another row.
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, True))
        ' In this block Group is assigned after SubItems.Add, but in most other blocks it comes
        ' before it. The two properties do not depend on each other, so either order gives the
        ' same row.
        curitem.Group = SettingsView.Groups("AnswerGroup")
        ' Item tooltips appear only when the list's ShowItemToolTips is True.
        curitem.ToolTipText = CType(DISPLAYTEXT("AnswerBulletTypeDes"), String)
        ' In this method Tag holds one of six strings: combo, text, dirdialog, chartcolors, color
        ' or gridsize. Tag is an Object, so nothing here checks the value. Any code that compares
        ' it later sees exactly the string assigned here, and case and spelling must match.
        curitem.Tag = "combo"

        ' Each advanced row sits in its own If block. Rows of one group are drawn in the order
        ' they were added, unless the list sorts its items. Moving a block therefore moves its row
        ' within its group, while merging two adjacent blocks changes nothing.
        If advanced Then
            ' With advanced True this is the first BackupGroup row, so it heads that group.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("BackupMaintenance"))
            curitem.Name = "BackupMaintenance"
            ' Here Group is set before the value column is added, the reverse of the
            ' AnswerBulletType block. The resulting row is the same.
            curitem.Group = SettingsView.Groups("BackupGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            ' Dark red marks the row as advanced. Set on the item, it colours both columns,
            ' because UseItemStyleForSubItems keeps its default of True on this row.
            curitem.ForeColor = Color.DarkRed
            ' For most rows the tooltip key is the setting key followed by Des. The exceptions are
            ' the twelve chart colour rows, the ten Response rows and the ANStyle row.
            curitem.ToolTipText = CType(DISPLAYTEXT("BackupMaintenanceDes"), String)
            ' Like most rows in this method, this one uses the combo Tag. The other Tag values are
            ' used only by the path, colour, text and grid size rows.
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' BackupSessions is the second BackupGroup row, so inside that group it shows after
            ' BackupMaintenance.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("BackupSessions"))
            curitem.Name = "BackupSessions"
            curitem.Group = SettingsView.Groups("BackupGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("BackupSessionsDes"), String)
            curitem.Tag = "combo"
        End If

        ' RealTimeBackupPath is the last of the three BackupGroup rows and the first of the two
        ' rows in this method with the dirdialog Tag.
        If advanced Then
            ' RealTimeBackupPath and TPSavePath are the only rows with the "dirdialog" Tag. Their
            ' values are shown exactly as GetSettingValue returns them.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("RealTimeBackupPath"))
            ' The setting key matches the label key here, so the value and the label are looked up
            ' by the same string.
            curitem.Name = "RealTimeBackupPath"
            curitem.Group = SettingsView.Groups("BackupGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("RealTimeBackupPathDes"), String)
            curitem.Tag = "dirdialog"
        End If

        ' ChartScale is added before the advanced colour rows. That makes it the first chart row
        ' in both modes.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("ChartScale"))
        curitem.Name = "ChartScale"
        curitem.Group = SettingsView.Groups("ChartGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("ChartScaleDes"), String)
        curitem.Tag = "combo"

        ' ChartColors is a single combo row that holds one value. The twelve per-colour rows below
        ' are separate settings, and they are added only when advanced is True.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("ChartColors"))
        curitem.Name = "ChartColors"
        curitem.Group = SettingsView.Groups("ChartGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("ChartColorsDes"), String)
        curitem.Tag = "combo"

        ' With advanced False none of the twelve colour rows is created, so none of their CInt
        ' conversions runs. In basic mode a stored chart colour that fails to convert cannot stop
        ' the list from being filled. With advanced True, the list is built in a single pass from
        ' here on, and a failing conversion in any of these rows ends it.
        If advanced Then
            ' The label number runs from 1 to 10, but the key prefix runs from 1 to 9 and then 0,
            ' so the tenth colour is stored as "0CustomChartColor". The correct and incorrect
            ' colours further down use the prefixes C and I.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 1")
            curitem.Name = "1CustomChartColor"
            ' This must be False before the value cell is styled. With the default True, the list
            ' draws every column in the item's style, and the BackColor and ForeColor set on
            ' SubItems(1) would not show. With it False, the DarkRed set on the item later colours
            ' only the label column.
            curitem.UseItemStyleForSubItems = False
            ' All colour rows in this block go to ChartGroup. There they appear after ChartColors
            ' and before ChartLabels, because that is the order of the Add calls.
            curitem.Group = SettingsView.Groups("ChartGroup")
            ' For colour rows, GetSettingValue has to return the colour as a signed 32-bit ARGB
            ' integer in text. CInt throws on any other text, and also on a value beyond the Int32
            ' range, such as the unsigned form 4294967295.
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            ' BackColor is taken from the integer before the text is replaced below. After the
            ' replacement the text is "R,G,B", which no longer converts with CInt, so these steps
            ' must stay in this order.
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            ' This picks text that stays readable on the swatch. ToArgb is signed, so an opaque
            ' colour FFRRGGBB reads as 0xFFRRGGBB minus 2^32: black is -16777216 and white is -1.
            ' The cut at -8000000 falls at RGB 0x85EE00, so opaque colours below that get white
            ' text; these are roughly the ones with a red part of 133 or less. For example, pure
            ' blue (-16776961) gets white text and yellow (-256) gets black. Zero is fully
            ' transparent black and also gets white. A transparent colour with nonzero RGB is
            ' positive and gets black.
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                ' For example, opaque grey 0x808080 gives ToArgb 0xFF808080 minus 2^32, which is
                ' -8355712. That is below -8000000, so its value text is white.
                curitem.SubItems(1).ForeColor = Color.White
            Else
                ' For example, opaque grey 0x868686 gives -7960954, which is above the cut, so its
                ' text is black. Opaque red gives -65536 and is also black.
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            ' Only the red, green and blue parts are shown, so -16776961 becomes "0,0,255" and the
            ' alpha part disappears from the text. Every part on the right side is computed from
            ' the stored integer before Text is overwritten. After this line, the integer survives
            ' in the row only as SubItems(1).BackColor.
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            ' The chart colour rows use the "chartcolors" Tag, while the grid colour rows further
            ' down use "color", so the two sets get different edit styles.
            curitem.Tag = "chartcolors"

            ' Every colour block repeats the same order: turn off the item style, read the
            ' integer, set BackColor, pick the text colour, replace the text with R,G,B, then set
            ' the row's own colour, tooltip and Tag. A block changed on its own will be drawn
            ' differently from the rest. All chart colour rows share the Settings-TTipCustColor
            ' tooltip.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 2")
            ' For the colours 1 to 9, the key prefix is the same digit as the number in the label.
            ' Only the tenth row breaks this pattern.
            curitem.Name = "2CustomChartColor"
            ' Each colour block needs its own UseItemStyleForSubItems = False. The setting belongs
            ' to the item just created, not to the curitem variable, so the earlier block's
            ' setting does not carry over.
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            ' A stored value of -16777216 gives opaque black in this row. The cut then picks white
            ' text, and the value is shown as 0,0,0.
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            ' If this CInt throws, the row stays in the list with its raw text and no swatch, and
            ' no later row of the method is added.
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"

            ' From here to the tenth colour, the blocks differ only in the number appended to the
            ' label and the prefix of the key.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 3")
            curitem.Name = "3CustomChartColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            ' CInt also accepts decimal text and rounds half to even. The text 2.5 becomes 2, a
            ' fully transparent colour with blue 2, which gets black text and is shown as 0,0,2.
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"

            ' Fourth chart colour row, key 4CustomChartColor. It has the same steps and Tag as the
            ' rows before it.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 4")
            curitem.Name = "4CustomChartColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            ' A stored 0 passes CInt and gives transparent black. Only the zero test makes its
            ' text white, because 0 is not below -8000000. The value is shown as 0,0,0.
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"

            ' Fifth chart colour row. Its key prefix 5 matches the label number.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 5")
            curitem.Name = "5CustomChartColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            ' A stored 255 is blue with alpha 0. It is positive, so its text is black, yet it is
            ' shown as 0,0,255, the same text as opaque blue -16776961, which gets white text. Two
            ' rows can therefore show the same R,G,B text with different text colours.
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"

            ' Sixth chart colour row, key 6CustomChartColor.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 6")
            curitem.Name = "6CustomChartColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            ' After conversion the value text ranges from 0,0,0 to 255,255,255. It is at most
            ' eleven characters long, whatever the stored alpha was.
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"

            ' Seventh chart colour row. The label is the shared Colors-ChartColor text followed by
            ' a space and 7.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 7")
            curitem.Name = "7CustomChartColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"

            ' Eighth chart colour row, key 8CustomChartColor.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 8")
            curitem.Name = "8CustomChartColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"

            ' Ninth chart colour row. This is the last one whose key prefix equals its label
            ' number.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 9")
            curitem.Name = "9CustomChartColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"

            curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " 10")
            ' The label says 10 but the key prefix is 0, which continues the 1 to 9 numbering in a
            ' single character.
            curitem.Name = "0CustomChartColor"
            ' The tenth row goes through the same style steps as the nine before it. Only its
            ' label and key break the numbering pattern.
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"

            ' For Russian, the two localized parts are joined with " - ". Every other language
            ' joins them with a single space. The row key is the same in every language.
            If m_eLangSelection = TurningPoint.ControlModule.LangSelection.Russian Then
                ' Both branches assign curitem, so the steps below apply to whichever label was
                ' built. Only the label text differs between the branches.
                curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " - " & DISPLAYTEXT("Colors-Correct"))
            Else
                ' The language is read from m_eLangSelection while this method runs. The separator
                ' chosen here therefore reflects the language in effect at the time of the call.
                curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " " & DISPLAYTEXT("Colors-Correct"))
            End If
            ' The key prefix C stands in the same place as the digits used for the numbered chart
            ' colours.
            curitem.Name = "CCustomChartColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"

            ' The Incorrect row repeats the language split of the Correct row. Both places must
            ' change together, or the two labels will use different separators.
            If m_eLangSelection = TurningPoint.ControlModule.LangSelection.Russian Then
                ' With Russian selected, the label is the chart colour text, then " - ", then the
                ' incorrect text.
                curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " - " & DISPLAYTEXT("Colors-Incorrect"))
            Else
                curitem = SettingsView.Items.Add(DISPLAYTEXT("Colors-ChartColor") & " " & DISPLAYTEXT("Colors-Incorrect"))
            End If
            ' ICustomChartColor is the last colour row and the last row inside this advanced
            ' block.
            curitem.Name = "ICustomChartColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("Settings-TTipCustColor"), String)
            curitem.Tag = "chartcolors"
        End If


        ' Rows from here on in the chart group are added whatever the advanced value is. This
        ' means the group always shows ChartScale, ChartColors, ChartLabels, ChartValueFormat and
        ' StandardChartType.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("ChartLabels"))
        ' ChartLabels follows the colour rows when they are present, and follows ChartColors
        ' directly when they are not.
        curitem.Name = "ChartLabels"
        curitem.Group = SettingsView.Groups("ChartGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("ChartLabelsDes"), String)
        curitem.Tag = "combo"

        ' ChartValueFormat comes right after ChartLabels in both modes. When advanced is True,
        ' ResetCharts and ReviewOnly follow it.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("ChartValueFormat"))
        curitem.Name = "ChartValueFormat"
        curitem.Group = SettingsView.Groups("ChartGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("ChartValueFormatDes"), String)
        curitem.Tag = "combo"

        ' ResetCharts is one of two advanced chart rows added after the colour block rather than
        ' inside it.
        If advanced Then
            curitem = SettingsView.Items.Add(DISPLAYTEXT("ResetCharts"))
            curitem.Name = "ResetCharts"
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("ResetChartsDes"), String)
            curitem.Tag = "combo"
        End If

        ' ReviewOnly is the last advanced chart row. With advanced True, StandardChartType ends up
        ' after it.
        If advanced Then
            curitem = SettingsView.Items.Add(DISPLAYTEXT("ReviewOnly"))
            curitem.Name = "ReviewOnly"
            curitem.Group = SettingsView.Groups("ChartGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("ReviewOnlyDes"), String)
            curitem.Tag = "combo"
        End If

        ' StandardChartType is the last chart row added, so it is the bottom row of ChartGroup in
        ' both modes.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("StandardChartType"))
        curitem.Name = "StandardChartType"
        curitem.Group = SettingsView.Groups("ChartGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("StandardChartTypeDes"), String)
        curitem.Tag = "combo"

        ' This is the first CompetitionGroup row. That group's header text comes from the
        ' leaderboardsettings key, not from a key named after the group.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("DefaultNumTeams"))
        curitem.Name = "DefaultNumTeams"
        curitem.Group = SettingsView.Groups("CompetitionGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("DefaultNumTeamsDes"), String)
        curitem.Tag = "combo"

        ' IncludeNonResponders is the second leaderboard row. Like the others in this group, it is
        ' added in both modes.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("IncludeNonResponders"))
        curitem.Name = "IncludeNonResponders"
        curitem.Group = SettingsView.Groups("CompetitionGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("IncludeNonRespondersDes"), String)
        curitem.Tag = "combo"

        ' MaxResponders has the combo Tag, like all five CompetitionGroup rows.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("MaxResponders"))
        curitem.Name = "MaxResponders"
        curitem.Group = SettingsView.Groups("CompetitionGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("MaxRespondersDes"), String)
        curitem.Tag = "combo"

        ' ParticipantsInLeaderboard is the fourth leaderboard row. The racing rows come between it
        ' and TeamsInLeaderboard in the add order.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("ParticipantsInLeaderboard"))
        curitem.Name = "ParticipantsInLeaderboard"
        curitem.Group = SettingsView.Groups("CompetitionGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("ParticipantsInLeaderboardDes"), String)
        curitem.Tag = "combo"

        ' Four racing rows follow, placed between two parts of the leaderboard rows in the add
        ' order. Their group is RacingGroup.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("RaceAnimationSpeed"))
        curitem.Name = "RaceAnimationSpeed"
        curitem.Group = SettingsView.Groups("RacingGroup")
        ' Like SkipRemainingRaceSlides, this row passes True as the fourth GetSettingValue
        ' argument, while the other rows pass False.
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", True, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("RaceAnimationSpeedDes"), String)
        curitem.Tag = "combo"

        ' RacersMaxDisplayed passes False as the fourth GetSettingValue argument, unlike
        ' RaceAnimationSpeed before it and SkipRemainingRaceSlides after it.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("RacersMaxDisplayed"))
        curitem.Name = "RacersMaxDisplayed"
        curitem.Group = SettingsView.Groups("RacingGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("RacersMaxDisplayedDes"), String)
        curitem.Tag = "combo"

        ' RaceEndPoints is the only racing row with the text Tag. The other three use combo.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("RaceEndPoints"))
        curitem.Name = "RaceEndPoints"
        curitem.Group = SettingsView.Groups("RacingGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("RaceEndPointsDes"), String)
        curitem.Tag = "text"

        ' SkipRemainingRaceSlides closes the racing rows. The next row goes back to
        ' CompetitionGroup.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("SkipRemainingRaceSlides"))
        curitem.Name = "SkipRemainingRaceSlides"
        curitem.Group = SettingsView.Groups("RacingGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", True, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("SkipRemainingRaceSlidesDes"), String)
        curitem.Tag = "combo"

        ' A row's group comes from its Group property, not from the order it was added in. The
        ' racing rows added just above therefore do not split the leaderboard group on screen;
        ' this row still appears with the other leaderboard rows.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("TeamsInLeaderboard"))
        ' TeamsInLeaderboard is the fifth and last CompetitionGroup row.
        curitem.Name = "TeamsInLeaderboard"
        curitem.Group = SettingsView.Groups("CompetitionGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("TeamsInLeaderboardDes"), String)
        curitem.Tag = "combo"


        ' The four FIB rows are added in both modes and all use the combo Tag. Their keys and
        ' tooltip keys all follow the Name plus Des pattern.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("FIBDisplayKeywords"))
        curitem.Name = "FIBDisplayKeywords"
        curitem.Group = SettingsView.Groups("FIBGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("FIBDisplayKeywordsDes"), String)
        curitem.Tag = "combo"

        ' Second FIB row. It is looked up and labelled by the same key.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("FIBDisplayResults"))
        curitem.Name = "FIBDisplayResults"
        curitem.Group = SettingsView.Groups("FIBGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("FIBDisplayResultsDes"), String)
        curitem.Tag = "combo"

        ' Third FIB row. Its tooltip key is the setting key with Des appended.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("FIBIncludeOther"))
        curitem.Name = "FIBIncludeOther"
        curitem.Group = SettingsView.Groups("FIBGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("FIBIncludeOtherDes"), String)
        curitem.Tag = "combo"

        ' FIBNumResults is the last FIB row. It uses the combo Tag even though it holds a count.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("FIBNumResults"))
        curitem.Name = "FIBNumResults"
        curitem.Group = SettingsView.Groups("FIBGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("FIBNumResultsDes"), String)
        curitem.Tag = "combo"

        ' AddInAlwaysLoaded is the first MiscGroup row. With advanced False the group holds five
        ' rows: AddInAlwaysLoaded, AlwaysOpenPoll, CheckForUpdates, CorrectPointValue and
        ' IncorrectPointValue. With advanced True it holds fifteen.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("AddInAlwaysLoaded"))
        curitem.Name = "AddInAlwaysLoaded"
        curitem.Group = SettingsView.Groups("MiscGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("AddInAlwaysLoadedDes"), String)
        curitem.Tag = "combo"

        ' AllowDuplicates is the first advanced MiscGroup row. It shows between AddInAlwaysLoaded
        ' and AlwaysOpenPoll.
        If advanced Then
            curitem = SettingsView.Items.Add(DISPLAYTEXT("AllowDuplicates"))
            curitem.Name = "AllowDuplicates"
            curitem.Group = SettingsView.Groups("MiscGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("AllowDuplicatesDes"), String)
            curitem.Tag = "combo"
        End If

        ' AllowUserFeedback is the second advanced row in a row of the Misc group. It also sits
        ' before AlwaysOpenPoll.
        If advanced Then
            curitem = SettingsView.Items.Add(DISPLAYTEXT("AllowUserFeedback"))
            curitem.Name = "AllowUserFeedback"
            curitem.Group = SettingsView.Groups("MiscGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("AllowUserFeedbackDes"), String)
            curitem.Tag = "combo"
        End If

        ' AlwaysOpenPoll is a basic row, so in basic mode it directly follows AddInAlwaysLoaded.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("AlwaysOpenPoll"))
        curitem.Name = "AlwaysOpenPoll"
        curitem.Group = SettingsView.Groups("MiscGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("AlwaysOpenPollDes"), String)
        curitem.Tag = "combo"

        ' AutoUpdateAliases separates AlwaysOpenPoll from the update row when advanced is True.
        If advanced Then
            curitem = SettingsView.Items.Add(DISPLAYTEXT("AutoUpdateAliases"))
            curitem.Name = "AutoUpdateAliases"
            curitem.Group = SettingsView.Groups("MiscGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("AutoUpdateAliasesDes"), String)
            curitem.Tag = "combo"
        End If

        curitem = SettingsView.Items.Add(DISPLAYTEXT("AutoCheckForUpdates"))
        ' The label key is AutoCheckForUpdates, but the setting key is CheckForUpdates, and the
        ' tooltip key follows the setting key. Renaming either one must preserve this split.
        curitem.Name = "CheckForUpdates"
        ' This row is grouped, tagged and valued through the CheckForUpdates key, while its label
        ' comes from another key.
        curitem.Group = SettingsView.Groups("MiscGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("CheckForUpdatesDes"), String)
        curitem.Tag = "combo"

        ' CorrectPointValue and IncorrectPointValue are the two MiscGroup rows with the text Tag,
        ' and both are added in both modes.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("CorrectPointValue"))
        curitem.Name = "CorrectPointValue"
        curitem.Group = SettingsView.Groups("MiscGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("CorrectPointValueDes"), String)
        curitem.Tag = "text"

        If advanced Then
            ' TPSavePath is added between CorrectPointValue and IncorrectPointValue. In advanced
            ' mode it therefore separates the two point value rows, and IncludePPT does as well.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("TPSavePath"))
            curitem.Name = "TPSavePath"
            curitem.Group = SettingsView.Groups("MiscGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("TPSavePathDes"), String)
            curitem.Tag = "dirdialog"
        End If

        If advanced Then
            ' IncludePPT is the second advanced row placed between the two point value rows.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("IncludePPT"))
            curitem.Name = "IncludePPT"
            curitem.Group = SettingsView.Groups("MiscGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("IncludePPTDes"), String)
            curitem.Tag = "combo"
        End If

        ' IncorrectPointValue is the last basic MiscGroup row. Every Misc row after it is
        ' advanced.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("IncorrectPointValue"))
        curitem.Name = "IncorrectPointValue"
        curitem.Group = SettingsView.Groups("MiscGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("IncorrectPointValueDes"), String)
        curitem.Tag = "text"
        ' This If follows the previous row without a blank line, but it is an independent block
        ' like the others.
        If advanced Then
            curitem = SettingsView.Items.Add(DISPLAYTEXT("InputSource"))
            curitem.Name = "InputSource"
            curitem.Group = SettingsView.Groups("MiscGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("InputSourceDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' All labels in this list, including the Russian separator choice for the colour rows,
            ' are computed only while this method runs. They reflect the language in effect at
            ' that time, whatever value this row shows.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Language"))
            curitem.Name = "Language"
            curitem.Group = SettingsView.Groups("MiscGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("LanguageDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' MultiRespDivisor is an advanced Misc row with the combo Tag.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("MultiRespDivisor"))
            curitem.Name = "MultiRespDivisor"
            curitem.Group = SettingsView.Groups("MiscGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("MultiRespDivisorDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' NumResponses is the next advanced Misc row. It shows after MultiRespDivisor.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("NumResponses"))
            curitem.Name = "NumResponses"
            curitem.Group = SettingsView.Groups("MiscGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("NumResponsesDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' ZeroBased is the last MiscGroup row in advanced mode.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("ZeroBased"))
            curitem.Name = "ZeroBased"
            curitem.Group = SettingsView.Groups("MiscGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("ZeroBasedDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' PollingCycle is the only row in M2MGroup.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("PollingCycle"))
            curitem.Name = "PollingCycle"
            curitem.Group = SettingsView.Groups("M2MGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PollingCycleDes"), String)
            curitem.Tag = "combo"
        End If


        ' All ten priority rank rows share the PRResponseDes tooltip; only the label and the key
        ' change with the number. These keys run from Response1 to Response10, with the number at
        ' the end, unlike the chart colour keys, which put a single character in front.
        If advanced Then
            ' Response1 opens the priority rank block. Its label key and setting key are the same
            ' string.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Response1"))
            curitem.Name = "Response1"
            curitem.Group = SettingsView.Groups("PriorityRankGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PRResponseDes"), String)
            ' The ten Response rows use the text Tag. With advanced True they make up ten of the
            ' fifteen text rows in the list.
            curitem.Tag = "text"

            ' Response2 to Response9 repeat the first block, changing only the label key and the
            ' setting key.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Response2"))
            curitem.Name = "Response2"
            curitem.Group = SettingsView.Groups("PriorityRankGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PRResponseDes"), String)
            curitem.Tag = "text"

            curitem = SettingsView.Items.Add(DISPLAYTEXT("Response3"))
            curitem.Name = "Response3"
            curitem.Group = SettingsView.Groups("PriorityRankGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PRResponseDes"), String)
            curitem.Tag = "text"

            curitem = SettingsView.Items.Add(DISPLAYTEXT("Response4"))
            curitem.Name = "Response4"
            curitem.Group = SettingsView.Groups("PriorityRankGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PRResponseDes"), String)
            curitem.Tag = "text"

            curitem = SettingsView.Items.Add(DISPLAYTEXT("Response5"))
            curitem.Name = "Response5"
            curitem.Group = SettingsView.Groups("PriorityRankGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PRResponseDes"), String)
            curitem.Tag = "text"

            curitem = SettingsView.Items.Add(DISPLAYTEXT("Response6"))
            curitem.Name = "Response6"
            curitem.Group = SettingsView.Groups("PriorityRankGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PRResponseDes"), String)
            curitem.Tag = "text"

            curitem = SettingsView.Items.Add(DISPLAYTEXT("Response7"))
            curitem.Name = "Response7"
            curitem.Group = SettingsView.Groups("PriorityRankGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PRResponseDes"), String)
            curitem.Tag = "text"

            curitem = SettingsView.Items.Add(DISPLAYTEXT("Response8"))
            curitem.Name = "Response8"
            curitem.Group = SettingsView.Groups("PriorityRankGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PRResponseDes"), String)
            curitem.Tag = "text"

            curitem = SettingsView.Items.Add(DISPLAYTEXT("Response9"))
            curitem.Name = "Response9"
            curitem.Group = SettingsView.Groups("PriorityRankGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PRResponseDes"), String)
            curitem.Tag = "text"

            ' Response10 is the last priority rank row. Its key ends in 10, whereas the tenth
            ' chart colour's key starts with 0.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("Response10"))
            curitem.Name = "Response10"
            curitem.Group = SettingsView.Groups("PriorityRankGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("PRResponseDes"), String)
            curitem.Tag = "text"
        End If

        If advanced Then
            ' BubbleGrouping is the first of the four RankingGroup rows.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("BubbleGrouping"))
            curitem.Name = "BubbleGrouping"
            curitem.Group = SettingsView.Groups("RankingGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("BubbleGroupingDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' BubbleNameVisible is the second ranking row, with the combo Tag.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("BubbleNameVisible"))
            curitem.Name = "BubbleNameVisible"
            curitem.Group = SettingsView.Groups("RankingGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("BubbleNameVisibleDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' BubbleValueFormat is the third ranking row.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("BubbleValueFormat"))
            curitem.Name = "BubbleValueFormat"
            curitem.Group = SettingsView.Groups("RankingGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("BubbleValueFormatDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' BubbleSizeVisible is the last ranking row.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("BubbleSizeVisible"))
            curitem.Name = "BubbleSizeVisible"
            curitem.Group = SettingsView.Groups("RankingGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("BubbleSizeVisibleDes"), String)
            curitem.Tag = "combo"
        End If

        curitem = SettingsView.Items.Add(DISPLAYTEXT("ANStyle"))
        ' The label key is ANStyle but the setting key is ANTextDeclaration, so a lookup by label
        ' key would not find this setting.
        curitem.Name = "ANTextDeclaration"
        curitem.Group = SettingsView.Groups("RespRemindGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        ' The tooltip key follows the label key ANStyle, not the setting key ANTextDeclaration.
        ' The CDStyle and AutoCheckForUpdates rows do the opposite.
        curitem.ToolTipText = CType(DISPLAYTEXT("ANStyleDes"), String)
        curitem.Tag = "combo"

        ' ANText is a text row and directly follows its style row in RespRemindGroup.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("ANText"))
        curitem.Name = "ANText"
        curitem.Group = SettingsView.Groups("RespRemindGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("ANTextDes"), String)
        curitem.Tag = "text"

        ' AutoAdvance is the third RespRemindGroup row. It is added in both modes.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("AutoAdvance"))
        curitem.Name = "AutoAdvance"
        curitem.Group = SettingsView.Groups("RespRemindGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("AutoAdvanceDes"), String)
        curitem.Tag = "combo"

        curitem = SettingsView.Items.Add(DISPLAYTEXT("CDStyle"))
        ' The label key is CDStyle but the setting key is Countdown, and the tooltip key follows
        ' the setting key.
        curitem.Name = "Countdown"
        ' Group, value and tooltip all go through the Countdown key. Only the label uses CDStyle.
        curitem.Group = SettingsView.Groups("RespRemindGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("CountdownDes"), String)
        curitem.Tag = "combo"

        ' CountdownSeconds has the text Tag. ANText is the only other text row in RespRemindGroup.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("CountdownSeconds"))
        curitem.Name = "CountdownSeconds"
        curitem.Group = SettingsView.Groups("RespRemindGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("CountdownSecondsDes"), String)
        curitem.Tag = "text"

        ' RCStyle is looked up, labelled and described with the same key.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("RCStyle"))
        curitem.Name = "RCStyle"
        curitem.Group = SettingsView.Groups("RespRemindGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("RCStyleDes"), String)
        curitem.Tag = "combo"

        ' RCFormat follows RCStyle in RespRemindGroup.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("RCFormat"))
        curitem.Name = "RCFormat"
        curitem.Group = SettingsView.Groups("RespRemindGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("RCFormatDes"), String)
        curitem.Tag = "combo"

        ' GridStyle is a basic row placed in RespRemindGroup. It therefore shows in basic mode,
        ' when RespGridGroup has no rows at all.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("GridStyle"))
        curitem.Name = "GridStyle"
        curitem.Group = SettingsView.Groups("RespRemindGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("GridStyleDes"), String)
        curitem.Tag = "combo"

        If advanced Then
            ' AutoSizeGrid is the first RespGridGroup row, ahead of the six grid colour rows.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("AutoSizeGrid"))
            curitem.Name = "AutoSizeGrid"
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("AutoSizeGridDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' The grid colour rows follow the same steps as the chart colours, but with the
            ' "color" Tag. Each one has its own tooltip instead of a shared one.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("CustomCellBackColor1"))
            curitem.Name = "CustomCellBackColor1"
            ' As in each chart colour block, the switch is set again for this new item, because
            ' the earlier rows' settings do not carry over to it.
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            ' As with the chart colours, BackColor and the text colour have to be set while Text
            ' still holds the integer.
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            ' The same cut applies here. A stored -16777216 shows as 0,0,0 in white text.
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            ' For example, a stored value of -1 is shown as "255,255,255" with black text.
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            ' Unlike the chart colours, each grid colour row looks up its own tooltip, named after
            ' its setting key plus Des.
            curitem.ToolTipText = CType(DISPLAYTEXT("CustomCellBackColor1Des"), String)
            curitem.Tag = "color"
        End If

        If advanced Then
            ' Second grid back colour row. It has the same steps and color Tag as
            ' CustomCellBackColor1.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("CustomCellBackColor2"))
            curitem.Name = "CustomCellBackColor2"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("CustomCellBackColor2Des"), String)
            curitem.Tag = "color"
        End If

        If advanced Then
            ' Third grid back colour row, key CustomCellBackColor3.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("CustomCellBackColor3"))
            curitem.Name = "CustomCellBackColor3"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("CustomCellBackColor3Des"), String)
            curitem.Tag = "color"
        End If

        If advanced Then
            ' Fourth and last numbered grid back colour row.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("CustomCellBackColor4"))
            curitem.Name = "CustomCellBackColor4"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("CustomCellBackColor4Des"), String)
            curitem.Tag = "color"
        End If

        If advanced Then
            ' CustomCellForeColor is styled like the back colour rows. The stored colour becomes
            ' the cell background, and a readable text colour is picked from it.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("CustomCellForeColor"))
            curitem.Name = "CustomCellForeColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("CustomCellForeColorDes"), String)
            curitem.Tag = "color"
        End If

        If advanced Then
            ' CustomGridBackColor is the sixth and last grid colour row, and the last row in the
            ' method whose value goes through CInt.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("CustomGridBackColor"))
            curitem.Name = "CustomGridBackColor"
            curitem.UseItemStyleForSubItems = False
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.UseItemStyleForSubItems = False
            curitem.SubItems(1).BackColor = Color.FromArgb(CInt(curitem.SubItems(1).Text))
            If curitem.SubItems(1).BackColor.ToArgb < -8000000 Or curitem.SubItems(1).BackColor.ToArgb = 0 Then
                curitem.SubItems(1).ForeColor = Color.White
            Else
                curitem.SubItems(1).ForeColor = Color.Black
            End If
            curitem.SubItems(1).Text = Color.FromArgb(CInt(curitem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(curitem.SubItems(1).Text)).B.ToString
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("CustomGridBackColorDes"), String)
            curitem.Tag = "color"
        End If

        If advanced Then
            ' GridFontSize follows the colour rows, with the combo Tag.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("GridFontSize"))
            curitem.Name = "GridFontSize"
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("GridFontSizeDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' DisplayDeviceID is an advanced RespGridGroup row.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("DisplayDeviceID"))
            curitem.Name = "DisplayDeviceID"
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("DisplayDeviceIDDes"), String)
            curitem.Tag = "combo"
        End If
        If advanced Then
            ' DisplayName follows DisplayDeviceID without a blank line, but it is a separate
            ' block.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("DisplayName"))
            curitem.Name = "DisplayName"
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("DisplayNameDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' GridOpacity is an advanced RespGridGroup row with the combo Tag.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("GridOpacity"))
            curitem.Name = "GridOpacity"
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("GridOpacityDes"), String)
            curitem.Tag = "combo"
        End If
        If advanced Then
            ' GridPosition comes right after GridOpacity in RespGridGroup.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("GridPosition"))
            curitem.Name = "GridPosition"
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("GridPositionDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' GridRotationInterval is the next advanced RespGridGroup row.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("GridRotationInterval"))
            curitem.Name = "GridRotationInterval"
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("GridRotationIntervalDes"), String)
            curitem.Tag = "combo"
        End If

        If advanced Then
            ' GridSize is an advanced RespGridGroup row, placed just before UseSchemeColors.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("GridSize"))
            curitem.Name = "GridSize"
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("GridSizeDes"), String)
            ' This is the only row with the "gridsize" Tag, so its edit style differs from every
            ' other row.
            curitem.Tag = "gridsize"
        End If
        If advanced Then
            ' UseSchemeColors is the last RespGridGroup row. It is also the last advanced row
            ' added by this method.
            curitem = SettingsView.Items.Add(DISPLAYTEXT("UseSchemeColors"))
            curitem.Name = "UseSchemeColors"
            curitem.Group = SettingsView.Groups("RespGridGroup")
            curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
            curitem.ForeColor = Color.DarkRed
            curitem.ToolTipText = CType(DISPLAYTEXT("UseSchemeColorsDes"), String)
            curitem.Tag = "combo"
        End If

        ' The three showbar rows are added in both modes and end the list.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("ShowbarVisible"))
        curitem.Name = "ShowbarVisible"
        curitem.Group = SettingsView.Groups("ShowbarGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("ShowbarVisibleDes"), String)
        curitem.Tag = "combo"

        ' ExpandShowbar is the second ShowbarGroup row.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("ExpandShowbar"))
        curitem.Name = "ExpandShowbar"
        curitem.Group = SettingsView.Groups("ShowbarGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("ExpandShowbarDes"), String)
        curitem.Tag = "combo"

        ' UseSecondaryMonitor is the last row added in both modes. With advanced False the list
        ' then holds 35 rows, and with advanced True it holds 92.
        curitem = SettingsView.Items.Add(DISPLAYTEXT("UseSecondaryMonitor"))
        curitem.Name = "UseSecondaryMonitor"
        curitem.Group = SettingsView.Groups("ShowbarGroup")
        curitem.SubItems.Add(GetSettingValue(curitem.Name, False, "", False, SettingTypes.PresentationSettings, False))
        curitem.ToolTipText = CType(DISPLAYTEXT("UseSecondaryMonitorDes"), String)
        curitem.Tag = "combo"

        ' EndUpdate lets the list repaint once with all the rows. It runs only if every row above
        ' was added without an exception, such as one from CInt on a colour value.
        SettingsView.EndUpdate()
        ' DoEvents processes queued window messages at once, so the list repaints before this
        ' method returns. It can also run other event handlers of this form, including ones that
        ' call this method again.
        Application.DoEvents()

    End Sub

End Class
End Namespace

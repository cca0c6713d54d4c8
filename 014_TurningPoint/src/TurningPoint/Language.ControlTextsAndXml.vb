' Applies localized texts from the module-level DISPLAYTEXT table to WinForms controls and menus,
' and saves that table as XML under APPDATA. SetCtlTexts walks container controls recursively and
' looks leaf controls up by Name, ListView columns by Tag and toolbar tooltips by a "TTip-" key.
' AddLanguageEntry either inserts a new key or, with override, inserts or replaces it.
' CreateLanguageXML writes every key except "CurLanguage", sorted, into the "turningpoint" element
' of TP-Language.xml, replacing that element's earlier contents.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Collections.Generic
Imports System.Text
Namespace TurningPoint

Partial Module Language

    ''' <summary>
    ''' Types are matched by exact GetType equality, so a subclass of Panel or TabControl falls
    ''' through to the last branch: it gets only its own text, and its children are not visited. sc
    ''' exists only to supply the SplitterPanel type.
    ''' </summary>
    Public Sub SetCtlTexts(ByRef CTRL As Object)
        Dim sc As New System.Windows.Forms.SplitContainer
        Dim x As New Object
        Dim y As New Object

        If CTRL.GetType Is GetType(System.Windows.Forms.Panel) OrElse CTRL.GetType Is GetType(System.Windows.Forms.SplitContainer) Then
            If CTRL.GetType Is GetType(System.Windows.Forms.SplitContainer) Then
                For Each x In CTRL.Controls
                    ' Only the two SplitterPanel children are descended into; the panels get no
                    ' text of their own.
                    If x.GetType Is sc.Panel1.GetType OrElse x.GetType Is sc.Panel2.GetType Then
                        For Each y In x.Controls
                            Call SetCtlTexts(y)
                        Next
                    End If
                Next
            Else
                For Each x In CTRL.Controls
                    Call SetCtlTexts(x)
                Next
            End If
        ElseIf CTRL.GetType Is GetType(System.Windows.Forms.TabControl) Then
            For Each x In CTRL.Controls
                Call SetCtlTexts(x)
            Next
        ElseIf CTRL.GetType Is GetType(System.Windows.Forms.TabPage) Then
            ' The TabPage is looked up without the ContainsKey check the final branch uses.
            CTRL.Text = DISPLAYTEXT(CTRL.Name.ToString).ToString
            For Each x In CTRL.Controls
                Call SetCtlTexts(x)
            Next
        ElseIf CTRL.GetType Is GetType(System.Windows.Forms.ListView) Then
            Dim oLV As System.Windows.Forms.ListView = CTRL
            For n As Integer = 0 To oLV.Columns.Count - 1
                ' Columns are keyed by Tag, not Name; a Nothing or empty Tag keeps the designer
                ' header.
                If oLV.Columns(n).Tag IsNot Nothing AndAlso oLV.Columns(n).Tag <> "" Then
                    oLV.Columns(n).Text = DISPLAYTEXT(oLV.Columns(n).Tag)
                End If
            Next
        ElseIf CTRL.GetType Is GetType(System.Windows.Forms.ToolBar) Then
            Dim oTBR As System.Windows.Forms.ToolBar = CTRL
            For Each x In oTBR.Buttons
                ' Only the listed button names get a tooltip; any other button is skipped by
                ' Continue For.
                If (x.Name = "tbbOpenExportScheme") Then
                    GoTo ttop
                ElseIf (x.Name = "tbbDeleteExportScheme") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton1") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton2") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton3") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton4") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton5") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton6") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton8") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton9") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton10") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton11") Then
                    GoTo ttop
                ElseIf (x.Name = "ToolBarButton12") Then
                    GoTo ttop
                ElseIf (x.Name = "tbbOpenExportScheme") Then
                    GoTo ttop
                ElseIf (x.Name = "tbbDeleteExportScheme") Then
                    GoTo ttop

                Else
                    Continue For
                End If
ttop:
                ' The key is "TTip-" plus the button name, e.g. "TTip-ToolBarButton3"; without
                ' that key, the tooltip is left as it is.
                If DISPLAYTEXT.Contains("TTip-" & x.name) Then
                    x.tooltiptext = DISPLAYTEXT("TTip-" & x.name).ToString
                End If

            Next
        Else
            ' The fallback for every other control; a name without an entry keeps its current
            ' text.
            If DISPLAYTEXT.ContainsKey(CTRL.Name) Then
                CTRL.Text = DISPLAYTEXT(CTRL.Name)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets a fixed list of frmSessionMgmt menu items by direct lookup, so each of these keys must
    ''' exist.
    ''' </summary>
    Public Sub SetMenuTexts(ByRef MyForm As frmSessionMgmt)
        MyForm.MenuItem1.Text = DISPLAYTEXT("MenuItem1")
        MyForm.MenuItem2.Text = DISPLAYTEXT("MenuItem2")
        MyForm.MenuItem4.Text = DISPLAYTEXT("MenuItem4")
        MyForm.MenuItem5.Text = DISPLAYTEXT("MenuItem5")
        MyForm.MenuItem6.Text = DISPLAYTEXT("MenuItem6")
        MyForm.MenuItem7.Text = DISPLAYTEXT("MenuItem7")
        MyForm.MenuItem8.Text = DISPLAYTEXT("MenuItem8")
        MyForm.MenuItemChgCVal.Text = DISPLAYTEXT("MenuItemChgCVal")
        MyForm.MenuItemChgIVal.Text = DISPLAYTEXT("MenuItemChgIVal")

        MyForm.PartListRefresh.Text = DISPLAYTEXT("PartListRefresh")

    End Sub

    Public Sub CreateLanguageXML()
        Dim DT As Object
        Dim collDT As System.Collections.ICollection
        Dim xtw As XmlTextWriter = Nothing
        Dim xdoc As New XmlDocument
        Dim xDocF As XmlDocumentFragment
        Dim xElT As XmlElement
        Dim xElL As XmlElement
        Dim xElM As XmlElement
        Dim xElK As String

        ' An existing file keeps its root and any other children; only "turningpoint" is rebuilt.
        ' XmlResolver Nothing stops external references in the file from being resolved while it
        ' loads.
        If System.IO.File.Exists(APPDATA & "\TP-Language.xml") = True Then
            xdoc.XmlResolver = Nothing
            xdoc.Load(APPDATA & "\TP-Language.xml")
            ' SelectSingleNode with a bare name finds only a direct child of the root.
            xElT = xdoc.DocumentElement.SelectSingleNode("turningpoint")
            If xElT Is Nothing Then
                xElT = xdoc.CreateElement("turningpoint")
                xdoc.DocumentElement.AppendChild(xElT)
            End If

        Else
            ' A new file gets the root Language Type="English-US" with an empty "turningpoint"
            ' child.
            xdoc = New XmlDocument
            xdoc.PreserveWhitespace = True

            xElL = xdoc.CreateElement("Language")
            xElL.SetAttribute("Type", "English-US")
            xdoc.AppendChild(xElL)
            xElT = xdoc.CreateElement("turningpoint")
            xElL.AppendChild(xElT)
        End If


        xDocF = xdoc.CreateDocumentFragment

        collDT = DISPLAYTEXT.Keys
        Dim arrayRecords As Collections.ArrayList = New Collections.ArrayList
        For Each DT In collDT
            arrayRecords.Add(DT.ToString)
        Next
        ' ArrayList.Sort compares strings, not numbers, so "MenuItem10" comes before "MenuItem2";
        ' the file order then does not depend on the order of the table.
        arrayRecords.Sort()

        For Each xElK In arrayRecords
            ' "CurLanguage" is kept out of the file.
            If xElK = "CurLanguage" Then
                Continue For
            End If
            ' Each entry becomes a String element with a Key attribute and the text as content.
            xElM = xdoc.CreateElement("String")
            xElM.SetAttribute("Key", xElK)
            xElM.InnerText = DISPLAYTEXT(xElK)
            xDocF.AppendChild(xElM)
        Next
        ' RemoveAll drops the old children and attributes, so keys no longer in DISPLAYTEXT
        ' disappear from the file.
        If xElT.HasChildNodes Then
            xElT.RemoveAll()
        End If
        xElT.AppendChild(xDocF)

        ' Overwrites the same path the file was loaded from, as indented UTF-8.
        xtw = New XmlTextWriter(APPDATA & "\TP-Language.xml", Encoding.UTF8)
        xtw.Formatting = Formatting.Indented
        xtw.IndentChar = " "
        xdoc.Save(xtw)
        xtw.WriteEndDocument()
        xtw.Flush()
        xtw.Close()


        xdoc = Nothing
        xDocF = Nothing
        xElL = Nothing
        xElT = Nothing
        xElM = Nothing
        collDT = Nothing
        DT = Nothing
    End Sub
    ''' <summary>
    ''' Without override, Add rejects a key that is already present; with override, the entry is
    ''' inserted or replaced.
    ''' </summary>
    Public Sub AddLanguageEntry(ByVal key As String, ByVal value As String, ByVal commment As String, Optional ByVal override As Boolean = False)
        If Not override Then
            DISPLAYTEXT.Add(key, value)
        Else
            UpdateLanguageEntry(key, value, commment)
        End If
    End Sub

    ''' <summary>
    ''' Same as the overload above, passing an empty comment.
    ''' </summary>
    Public Sub AddLanguageEntry(ByVal key As String, ByVal value As String, Optional ByVal override As Boolean = False)
        If Not override Then
            DISPLAYTEXT.Add(key, value)
        Else
            UpdateLanguageEntry(key, value, "")
        End If
    End Sub

    ''' <summary>
    ''' Replaces the value of an existing key or adds a new one, so it never fails on a duplicate
    ''' key.
    ''' </summary>
    Private Sub UpdateLanguageEntry(ByVal key As String, ByVal value As String, Optional commment As String = Nothing)
        If DISPLAYTEXT.ContainsKey(key) Then
            DISPLAYTEXT(key) = value
        Else
            DISPLAYTEXT.Add(key, value)
        End If
    End Sub

End Module
End Namespace

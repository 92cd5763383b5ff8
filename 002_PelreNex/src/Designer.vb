' A report designer form that loads a stored report record into an ActiveReports designer, keeps
' its toolbars, font boxes and property grid in step with the current selection, and writes the
' edited layout back into the record. When a report is opened, the record's XML is parsed and
' loaded into objDesigner. WriteTempFile then writes a sample XML file whose shape matches the
' chosen data set, so the designer can list its fields. On save, IRecord_Compare copies
' mobjDataSet into mobjLoadDataSet and fills the copy through IData_LoadDataSet. IRecord_Save and
' IRecord_Delete then work on that copy. Each time the selection changes, three routines refresh
' the toolbars and the property grid in a fixed order.
Imports HeroClass
Imports DataDynamics.ActiveReports.DataSources
Imports System.IO
Imports System.Xml
Imports System.Drawing.Text

Partial Public Class Designer
    Implements _Interface.IData, _Interface.IRecord

    ''' <summary>
    ''' Passed to Utility.WriteExecute on save. Nothing in this class assigns it, so it keeps its
    ''' default of False.
    ''' </summary>
    Private mblnOverRide As Boolean
    ''' <summary>
    ''' The report record as last read or saved. It is the baseline that IRecord_Compare copies,
    ''' that Undo reloads, and that DisplayAdjust inspects.
    ''' </summary>
    Private mobjDataSet As ReportDataSet
    ''' <summary>
    ''' Working copy built by IRecord_Compare from mobjDataSet plus the form's current values.
    ''' IRecord_Save and IRecord_Delete read it, so Compare has to run before either of them.
    ''' </summary>
    Private mobjLoadDataSet As ReportDataSet
    ''' <summary>
    ''' Type objects cached in Designer_Load. WriteTempFile compares each column's DataType against
    ''' them to choose a placeholder value, so they must be set before it runs.
    ''' </summary>
    Private mtypeInteger As Type
    Private mtypeString As Type
    Private mtypeDate As Type
    Private mtypeBoolean As Type
    Private mtypeDecimal As Type

    ''' <summary>
    ''' Form-level counters and scratch values shared by several methods. A method that loops on i
    ''' must not call another method that also loops on i inside that loop.
    ''' </summary>
    Private i As Integer
    Private cnt As Integer
    Private ctl As String
    Private Const DefaultIndexData As Integer = 0
    ''' <summary>
    ''' cboContext index given to a brand-new report when the record holds no reports.
    ''' </summary>
    Private Const DefaultIndexContext As Integer = 1

    ''' <summary>
    ''' Selection-size categories that setModes turns into enabled and disabled layout buttons.
    ''' </summary>
    Protected Enum toolbarModes
        singleControl = 0
        twoControls = 1
        multiControls = 2
        noControls = 3
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " HEROCMS Code "

    ''' <summary>
    ''' Positions of buttons in tlbMain. tlbMain_ButtonClick maps a clicked button through IndexOf,
    ''' so these values must follow the toolbar's button order. The separator at 2 has no action.
    ''' </summary>
    Private Enum ToolBarIndex
        NewReport = 0
        OpenReport = 1
        Separator0 = 2
        Save = 3
        SaveAndClose = 4
    End Enum

    ''' <summary>
    ''' Positions of the entries in cboData. Code compares cboData.SelectedIndex directly against
    ''' these values, so they must match the list's order. Nop (0) means no data set is chosen.
    ''' </summary>
    Private Enum DataIndex
        Nop = 0
        Appointment = 1
        Attachment = 2
        Invoice = 3
        InvoiceItem = 4
        CodeUsage = 5
        Encounter = 6
        FileItem = 7
        Insurer = 8
        Lab = 9
        LabItem = 10
        Mro = 11
        OmdCds = 12
        Patient = 13
        Patients = 14
        Payment = 15
        Provider = 16
        Recalls = 17
        RecallsCompliance = 18
        Referral = 19
        Requisition = 20
        Rx = 21
        RxItem = 22
        ScheduleDay = 23
        Statement = 24
        Summary = 25
        Tasks = 26
        Generic = 27
    End Enum

    ''' <summary>
    ''' Fills cmbFonts with every installed font family name in collection order and selects the
    ''' first one.
    ''' </summary>
    Private Sub fillFonts()
        Dim InstalledFonts As InstalledFontCollection
        cmbFonts.Items.Clear()
        InstalledFonts = New InstalledFontCollection
        For i = 0 To InstalledFonts.Families.Length - 1
            cmbFonts.Items.Add(InstalledFonts.Families(i).Name)
        Next
        cmbFonts.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Fills cmbFontSize with fixed point sizes. The single-digit entries carry a leading space.
    ''' Long.Parse in setFont accepts leading white space, so " 8" still yields 8.
    ''' </summary>
    Private Sub fillFontSizes()
        cmbFontSize.Items.Clear()
        cmbFontSize.Items.Add(" 8")
        cmbFontSize.Items.Add(" 9")
        cmbFontSize.Items.Add("10")
        cmbFontSize.Items.Add("11")
        cmbFontSize.Items.Add("12")
        cmbFontSize.Items.Add("14")
        cmbFontSize.Items.Add("16")
        cmbFontSize.Items.Add("18")
        cmbFontSize.Items.Add("20")
        cmbFontSize.Items.Add("22")
        cmbFontSize.Items.Add("24")
        cmbFontSize.Items.Add("26")
        cmbFontSize.Items.Add("28")
        cmbFontSize.Items.Add("36")
        cmbFontSize.Items.Add("48")
        cmbFontSize.Items.Add("72")
        cmbFontSize.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Lists the report style sheet's style names in cmbClassName and selects the first.
    ''' setClassName assigns the chosen name to the selected controls.
    ''' </summary>
    Private Sub fillClassName()
        cmbClassName.Items.Clear()
        For i = 0 To objDesigner.Report.StyleSheet.Count - 1
            cmbClassName.Items.Add(objDesigner.Report.StyleSheet.Item(i).Name)
        Next
        cmbClassName.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Converts a cboData position into the DataSetType value stored on the report record. For
    ''' example, position 13 gives DataSetType.Patient. OmdCds has no DataSetType and is encoded as
    ''' -1. Nop and unknown positions give 0.
    ''' </summary>
    Private Function DataIndexToDataSetType(ByVal intDataIndex As Integer) As Integer
        Select Case intDataIndex
            ' -1 marks the OmdCds choice. DataSetTypeToDataIndex turns it back into the OmdCds
            ' position.
            Case DataIndex.OmdCds : Return -1
            Case DataIndex.Appointment : Return DataSetType.Appointment
            Case DataIndex.Attachment : Return DataSetType.Attachment
            Case DataIndex.CodeUsage : Return DataSetType.CodeUsage
            Case DataIndex.Encounter : Return DataSetType.Encounter
            Case DataIndex.FileItem : Return DataSetType.FileItem
            Case DataIndex.Invoice : Return DataSetType.Invoice
            Case DataIndex.InvoiceItem : Return DataSetType.InvoiceItem
            Case DataIndex.Insurer : Return DataSetType.Insurer
            Case DataIndex.Lab : Return DataSetType.Lab
            Case DataIndex.LabItem : Return DataSetType.LabItem
            Case DataIndex.Mro : Return DataSetType.Mro
            Case DataIndex.Patient : Return DataSetType.Patient
            Case DataIndex.Patients : Return DataSetType.Patients
            Case DataIndex.Payment : Return DataSetType.Payment
            Case DataIndex.Provider : Return DataSetType.Provider
            Case DataIndex.Referral : Return DataSetType.Referral
            Case DataIndex.Recalls : Return DataSetType.Recalls
            Case DataIndex.RecallsCompliance : Return DataSetType.RecallsCompliance
            Case DataIndex.Requisition : Return DataSetType.Requisition
            Case DataIndex.Rx : Return DataSetType.Rx
            Case DataIndex.RxItem : Return DataSetType.RxItem
            Case DataIndex.ScheduleDay : Return DataSetType.ScheduleDay
            Case DataIndex.Statement : Return DataSetType.Statement
            Case DataIndex.Tasks : Return DataSetType.Tasks
            Case DataIndex.Generic : Return DataSetType.Generic
            Case DataIndex.Summary : Return DataSetType.Summary
            Case Else : Return 0
        End Select
    End Function
    ''' <summary>
    ''' Inverse of DataIndexToDataSetType, used when a stored report is loaded. DataSetType.Patient
    ''' maps back to position 13, -1 to OmdCds, and anything else to 0.
    ''' </summary>
    Private Function DataSetTypeToDataIndex(ByVal intDataSetType As Integer) As Integer
        Select Case intDataSetType
            Case -1 : Return DataIndex.OmdCds
            Case DataSetType.Appointment : Return DataIndex.Appointment
            Case DataSetType.Attachment : Return DataIndex.Attachment
            Case DataSetType.CodeUsage : Return DataIndex.CodeUsage
            Case DataSetType.Encounter : Return DataIndex.Encounter
            Case DataSetType.FileItem : Return DataIndex.FileItem
            Case DataSetType.Invoice : Return DataIndex.Invoice
            Case DataSetType.InvoiceItem : Return DataIndex.InvoiceItem
            Case DataSetType.Insurer : Return DataIndex.Insurer
            Case DataSetType.Lab : Return DataIndex.Lab
            Case DataSetType.LabItem : Return DataIndex.LabItem
            Case DataSetType.Mro : Return DataIndex.Mro
            Case DataSetType.Patient : Return DataIndex.Patient
            Case DataSetType.Patients : Return DataIndex.Patients
            Case DataSetType.Payment : Return DataIndex.Payment
            Case DataSetType.Provider : Return DataIndex.Provider
            Case DataSetType.Referral : Return DataIndex.Referral
            Case DataSetType.Recalls : Return DataIndex.Recalls
            Case DataSetType.RecallsCompliance : Return DataIndex.RecallsCompliance
            Case DataSetType.Requisition : Return DataIndex.Requisition
            Case DataSetType.Rx : Return DataIndex.Rx
            Case DataSetType.RxItem : Return DataIndex.RxItem
            Case DataSetType.ScheduleDay : Return DataIndex.ScheduleDay
            Case DataSetType.Statement : Return DataIndex.Statement
            Case DataSetType.Tasks : Return DataIndex.Tasks
            Case DataSetType.Generic : Return DataIndex.Generic
            Case DataSetType.Summary : Return DataIndex.Summary
            Case Else : Return 0
        End Select
    End Function
    ''' <summary>
    ''' Writes a one-row sample XML file for the data set chosen in cboData to "$$$.xml" in the
    ''' user's application data folder. It then points the report's XML data source at that file and
    ''' rebinds the report explorer, so the field list reflects the chosen structure. Called
    ''' whenever cboData or chkAllData changes, and from the DataSet property on load.
    ''' </summary>
    Private Sub WriteTempFile()
        Dim oDs As DataSet
        Dim oDt As DataTable
        Dim oDc As DataColumn
        Dim oDr As DataRow
        Dim oDl As DataRelation

        ' OmdCds has no generated data set. A prepared OmdCds.xml from the application folder is
        ' copied over the temp file instead.
        If cboData.SelectedIndex = DataIndex.OmdCds Then
            Try
                ' Deleting first lets FileCopy write a fresh copy. The empty Catch ignores
                ' failures such as the file not existing yet.
                Kill(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\$$$.xml")
            Catch
            End Try
            Try
                ' If the copy fails the error is swallowed, and the data source still points at
                ' the temp path below.
                FileCopy(Application.StartupPath & "\" & "OmdCds.xml", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\$$$.xml")
            Catch
            End Try
        ElseIf cboData.SelectedIndex > 0 Then
            ' Gets an empty typed data set through Factory.DataSet and fills it with one
            ' placeholder row per table. Only the column layout matters here.
            oDs = Factory.DataSet(DataIndexToDataSetType(cboData.SelectedIndex))
            ' Constraints are off because the placeholder rows leave key columns such as those
            ' ending in "Id" empty. Enforcing them could reject those rows or the parent links
            ' made below.
            oDs.EnforceConstraints = False
            For Each oDt In oDs.Tables
                ' Skips audit tables (name contains "Audit") and tables that ExcludeTable rejects.
                ' Skipped tables get no row.
                If InStr(oDt.TableName, "Audit") <= 0 And Not (ExcludeTable(oDt)) Then
                    ' One new row per table receives typed defaults. Columns that match none of
                    ' the rules below stay DBNull.
                    oDr = oDt.NewRow
                    oDt.Rows.Add(oDr)
                    For Each oDc In oDt.Columns
                        If mtypeInteger.Equals(oDc.DataType) Then
                            ' Integer columns whose names end in "Id" stay DBNull. The test
                            ' compares the first position of "Id" with where a trailing "Id" would
                            ' start. For "PatientId" (length 9) both are 8, so it is skipped. For
                            ' "Count", InStr gives 0 against 4, so it is set to 0.
                            If InStr(oDc.ColumnName, "Id") <> Len(oDc.ColumnName) - Len("Id") + 1 Then
                                oDr(oDc) = 0
                            End If
                        End If
                        ' Strings become empty, except ModifyRead and CodeTable, which stay
                        ' DBNull.
                        If mtypeString.Equals(oDc.DataType) And Not (oDc.ColumnName = "ModifyRead") And Not (oDc.ColumnName = "CodeTable") Then
                            oDr(oDc) = ""
                        End If
                        If mtypeDate.Equals(oDc.DataType) Then
                            ' Dates get a fixed placeholder of 1 Jan 1900.
                            oDr(oDc) = #1/1/1900#
                        End If
                        If mtypeDecimal.Equals(oDc.DataType) Then
                            oDr(oDc) = 0D
                        End If
                        If mtypeBoolean.Equals(oDc.DataType) Then
                            ' The named flag columns, and any name containing "Share" or "Join_",
                            ' stay DBNull. Every other Boolean column becomes False.
                            Select Case oDc.ColumnName
                                Case "Replicated"
                                Case "Check"
                                Case "Deleted"
                                Case "Search"
                                Case "Searchable"
                                Case "NotReadOnly"
                                Case "ReadOnly"
                                Case "ReadOnlyChildren"
                                Case "AllDataOnly"
                                Case "NoCleanDelete"
                                Case "NoQuery"
                                Case Else
                                    If InStr(oDc.ColumnName, "Share") <= 0 And InStr(oDc.ColumnName, "Join_") <= 0 Then
                                        oDr(oDc) = False
                                    End If
                            End Select
                        End If
                    Next
                End If
            Next

            ' Second pass, after every table has its row: links each table's row to row 0 of each
            ' parent table, so nested relations appear in the written XML.
            For Each oDt In oDs.Tables
                For Each oDl In oDt.ParentRelations
                    If oDt.Rows.Count <> 0 Then
                        oDt.Rows(0).SetParentRow(oDl.ParentTable.Rows(0))
                    End If
                Next
            Next
            ' WriteXml writes data only, without a schema, to the per-user temp file.
            oDs.WriteXml(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\$$$.xml")
        End If
        ' Only touched when a data source exists. When cboData is at Nop (0), FileURL is cleared
        ' so the report has no sample data.
        If Not (objDesigner.Report.DataSource Is Nothing) Then
            CType(objDesigner.Report.DataSource, XMLDataSource).FileURL = IIf(cboData.SelectedIndex = 0, "", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\$$$.xml")
        End If
        ' Clearing and reassigning the designer makes ReportExplorer1 re-read the report and show
        ' the new fields.
        ReportExplorer1.ReportDesigner = Nothing
        ReportExplorer1.ReportDesigner = objDesigner
    End Sub
    ''' <summary>
    ''' Returns True when the table, or any table reached by repeatedly following its first parent
    ''' relation, has a "WriteOnly" column. It also returns True when such a table has an
    ''' "AllDataOnly" column while chkAllData is unchecked.
    ''' </summary>
    Private Function ExcludeTable(ByVal objDT As DataTable) As Boolean
        ExcludeTable = objDT.Columns.Contains("WriteOnly") Or (objDT.Columns.Contains("AllDataOnly") And Not chkAllData.Checked)
        ' Climbs the first-parent chain until a table qualifies for exclusion or a table without
        ' parents is reached. Leaving through Exit Function at a root returns False.
        Do While ExcludeTable = False
            If objDT.ParentRelations.Count = 0 Then Exit Function
            objDT = objDT.ParentRelations.Item(0).ParentTable
            ExcludeTable = objDT.Columns.Contains("WriteOnly") Or (objDT.Columns.Contains("AllDataOnly") And Not chkAllData.Checked)
        Loop
    End Function

    ''' <summary>
    ''' Main toolbar: the clicked button's position is matched against ToolBarIndex. New and Open
    ''' reuse the menu handlers, passing Nothing as event args.
    ''' </summary>
    Private Sub tlbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Select Case tlbMain.Buttons.IndexOf(e.Button)
            Case ToolBarIndex.NewReport
                mnuNewReport_Click(Me, Nothing)
            Case ToolBarIndex.OpenReport
                mnuOpenDatabase_Click(Me, Nothing)
            Case ToolBarIndex.Save : mnuSaveDatabase_Click(Me, Nothing)
            Case ToolBarIndex.SaveAndClose : HeroApplication.SaveAndClose()
        End Select
    End Sub
    Private Sub Designer_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        HeroApplication.CloseForm(Me)
    End Sub
    Private Sub Designer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' HeroApplication.ClosingForm decides whether closing is cancelled. A True result keeps
        ' the form open.
        e.Cancel = HeroApplication.ClosingForm(Me)
    End Sub
    Private Sub Designer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Layout is only handed to HeroApplication when the form sits inside an MDI parent.
        If Me.MdiParent Is Nothing Then Exit Sub
        HeroApplication.ResizeForm(Me)
    End Sub
    ''' <summary>
    ''' Builds the menus and shortcuts, fills the font and style combos, and starts with every
    ''' layout button disabled, since nothing is selected yet.
    ''' </summary>
    Private Sub Designer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mnuItem As MenuItem

        ' Cached for WriteTempFile's column-type checks. cboData or chkAllData changes that fire
        ' before Load completes would find these still Nothing.
        mtypeInteger = Type.GetType("System.Int32")
        mtypeString = Type.GetType("System.String")
        mtypeDate = Type.GetType("System.DateTime")
        mtypeBoolean = Type.GetType("System.Boolean")
        mtypeDecimal = Type.GetType("System.Decimal")

        ' The first two items have no text and are hidden. They only supply the Ctrl+N and Ctrl+O
        ' shortcuts for New and Open.
        Me.ContextMenu = New ContextMenu
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuNewReport_Click, Shortcut.CtrlN))
        Me.ContextMenu.MenuItems.Add(New MenuItem(Nothing, AddressOf mnuOpenDatabase_Click, Shortcut.CtrlO))
        For Each mnuItem In Me.ContextMenu.MenuItems
            mnuItem.Visible = False
        Next
        ' Each Database/File item goes into the form's context menu, and a CloneMenu copy goes
        ' into the button's drop-down. A MenuItem can belong to only one parent menu, so the
        ' drop-down needs its own copy.
        btnOpen.DropDownMenu = New ContextMenu
        mnuItem = New MenuItem("Database", AddressOf mnuOpenDatabase_Click, Shortcut.CtrlO)
        Me.ContextMenu.MenuItems.Add(mnuItem)
        btnOpen.DropDownMenu.MenuItems.Add(mnuItem.CloneMenu())
        mnuItem = New MenuItem("File", AddressOf mnuOpenFile_Click)
        Me.ContextMenu.MenuItems.Add(mnuItem)
        btnOpen.DropDownMenu.MenuItems.Add(mnuItem.CloneMenu())
        btnSave.DropDownMenu = New ContextMenu
        mnuItem = New MenuItem("Database", AddressOf mnuSaveDatabase_Click, Shortcut.CtrlS)
        Me.ContextMenu.MenuItems.Add(mnuItem)
        btnSave.DropDownMenu.MenuItems.Add(mnuItem.CloneMenu())
        mnuItem = New MenuItem("File", AddressOf mnuSaveFile_Click)
        Me.ContextMenu.MenuItems.Add(mnuItem)
        btnSave.DropDownMenu.MenuItems.Add(mnuItem.CloneMenu())

        ' fillClassName reads objDesigner.Report.StyleSheet, so the designer's report must already
        ' exist here.
        fillClassName()
        fillFonts()
        fillFontSizes()
        ' No selection at start, so every alignment, spacing and sizing button is disabled.
        setModes(toolbarModes.noControls)
        objDesigner.Focus()
    End Sub
    ''' <summary>
    ''' Changing the all-data flag changes which tables ExcludeTable keeps, so the sample file is
    ''' rebuilt.
    ''' </summary>
    Private Sub chkAllData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllData.CheckedChanged
        WriteTempFile()
    End Sub
    Private Sub cboData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboData.SelectedIndexChanged
        WriteTempFile()
    End Sub
    ''' <summary>
    ''' Double-clicking the name or description box opens the report search, the same as Open &gt;
    ''' Database.
    ''' </summary>
    Private Sub txt_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.DoubleClick, txtDescription.DoubleClick
        mnuOpenDatabase_Click(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Applies the typed path as the data source's RecordsetPattern only when it differs. The
    ''' explorer is rebound so the field list follows the new pattern.
    ''' </summary>
    Private Sub txtPath_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPath.Leave
        If CType(objDesigner.Report.DataSource, XMLDataSource).RecordsetPattern <> txtPath.Text Then
            CType(objDesigner.Report.DataSource, XMLDataSource).RecordsetPattern = txtPath.Text
            ReportExplorer1.ReportDesigner = Nothing
            ReportExplorer1.ReportDesigner = objDesigner
        End If
    End Sub

    ''' <summary>
    ''' Fills the font, size and style combos from the selected TextBox, Label and CheckBox
    ''' controls. Controls of other types are ignored, and an empty selection leaves the combos
    ''' unchanged.
    ''' </summary>
    Private Sub selChangeReportToolbar()
        Dim Selected As String
        Dim Fonts, FontSizes, Styles As ArrayList
        Dim strFont As String
        Dim strFontSize As String
        Dim strClassName As String
        Fonts = New ArrayList
        FontSizes = New ArrayList
        Styles = New ArrayList
        strFont = ""
        strFontSize = ""
        strClassName = ""

        ' cnt is shared with selChangeLayoutToolbar and selChangePropGrid, and each re-reads it
        ' from the selection.
        cnt = objDesigner.Selection.Count

        If cnt = 0 Then
            Exit Sub

        Else

            For i = 0 To cnt - 1
                'Need to determine what determines if a control has a certain property...
                Selected = objDesigner.Selection.Item(i).GetType.ToString
                ' The IndexOf tests pre-filter type names. Only the three exact ActiveReports type
                ' names below actually contribute values.
                If Selected.IndexOf("TextBox") > 0 Or _
                    Selected.IndexOf("CheckBox") > 0 Or _
                    Selected.IndexOf("Label") > 0 Then

                    Select Case Selected
                        Case "DataDynamics.ActiveReports.TextBox"
                            strFont = CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.TextBox).Font.Name.ToString
                            strFontSize = CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.TextBox).Font.Size.ToString
                            strClassName = CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.TextBox).ClassName.ToString
                            ' A size is added only when its control also added a new font, and a
                            ' style only when a new size was added as well.
                            If Fonts.Contains(strFont) = False Then
                                Fonts.Add(strFont)
                                If FontSizes.Contains(strFontSize) = False Then
                                    FontSizes.Add(strFontSize)
                                    If Styles.Contains(strClassName) = False Then
                                        Styles.Add(strClassName)
                                    End If
                                End If
                            End If
                        Case "DataDynamics.ActiveReports.Label"
                            strFont = CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.Label).Font.Name.ToString
                            strFontSize = CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.Label).Font.Size.ToString
                            strClassName = CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.Label).ClassName.ToString
                            If Fonts.Contains(strFont) = False Then
                                Fonts.Add(strFont)
                                If FontSizes.Contains(strFontSize) = False Then
                                    FontSizes.Add(strFontSize)
                                    If Styles.Contains(strClassName) = False Then
                                        Styles.Add(strClassName)
                                    End If
                                End If
                            End If
                        Case "DataDynamics.ActiveReports.CheckBox"
                            strFont = CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.CheckBox).Font.Name
                            strFontSize = CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.CheckBox).Font.Size
                            strClassName = CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.CheckBox).ClassName
                            If Fonts.Contains(strFont) = False Then
                                Fonts.Add(strFont)
                                If FontSizes.Contains(strFontSize) = False Then
                                    FontSizes.Add(strFontSize)
                                    If Styles.Contains(strClassName) = False Then
                                        Styles.Add(strClassName)
                                    End If
                                End If
                            End If
                    End Select
                End If
            Next  'Find out what Fonts, FontSizes and Styles are selected...

            ' With more than one control selected and at least one styled, the combo is blanked
            ' but left enabled, so one choice can be applied to all of them. With nothing styled
            ' it is disabled. One font on a single control is shown as is. The handlers skip empty
            ' text, so blanking never applies a font.
            If Fonts.Count >= 1 AndAlso cnt > 1 Then
                cmbFonts.Text = ""
                cmbFonts.Enabled = True
            ElseIf Fonts.Count = 0 Then
                cmbFonts.Text = ""
                cmbFonts.Enabled = False
            ElseIf Fonts.Count = 1 Then
                cmbFonts.Text = Fonts(0).ToString
                cmbFonts.Enabled = True
            End If

            ' The size and style combos are blanked on the same multi-selection test as fonts.
            ' Their other branches use their own lists.
            If Fonts.Count >= 1 AndAlso cnt > 1 Then
                cmbFontSize.Text = ""
                cmbFontSize.Enabled = True
            ElseIf FontSizes.Count = 0 Then
                cmbFontSize.Text = ""
                cmbFontSize.Enabled = False
            ElseIf FontSizes.Count = 1 Then
                cmbFontSize.Text = FontSizes(0).ToString
                cmbFontSize.Enabled = True
            End If

            If Fonts.Count >= 1 AndAlso cnt > 1 Then
                cmbClassName.Text = ""
                cmbClassName.Enabled = True
            ElseIf Styles.Count = 0 Then
                cmbClassName.Text = ""
                cmbClassName.Enabled = False
            ElseIf Styles.Count = 1 Then
                cmbClassName.Text = Styles(0).ToString
                cmbClassName.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses a layout toolbar mode from the selection size. With exactly one object selected, the
    ''' single mode is only set when its base type is neither Section nor Object. Otherwise no
    ''' branch matches and the buttons keep their previous state.
    ''' </summary>
    Private Sub selChangeLayoutToolbar()
        cnt = objDesigner.Selection.Count
        If cnt = 0 Then
            setModes(toolbarModes.noControls)
        ElseIf cnt = 1 AndAlso _
            objDesigner.Selection.Item(0).GetType.BaseType.ToString <> "DataDynamics.ActiveReports.Section" AndAlso _
            objDesigner.Selection.Item(0).GetType.BaseType.ToString <> "System.Object" Then
            setModes(toolbarModes.singleControl)
        ElseIf cnt = 2 Then
            setModes(toolbarModes.twoControls)
        ElseIf cnt > 2 Then
            setModes(toolbarModes.multiControls)
        End If

    End Sub
    ''' <summary>
    ''' Shows every selected object in PropertyGrid1 at once. Any failure is reported with its
    ''' message, source and stack trace.
    ''' </summary>
    Private Sub selChangePropGrid()
        Dim objControl() As Object
        ' cnt is the array's upper bound. With 3 selected, cnt is 2 and the array has 3 slots.
        ' With nothing selected, cnt is -1 and New Object(-1) {} is empty, which clears the grid.
        cnt = (objDesigner.Selection.Count) - 1
        objControl = New Object(cnt) {}
        Try
            For i = 0 To objDesigner.Selection.Count - 1
                objControl.SetValue(objDesigner.Selection.Item(i), i)
            Next
            PropertyGrid1.SelectedObjects = objControl
        Catch exe As Exception
            MessageBox.Show(Me, exe.Message + ": " + exe.Source + ": " + exe.StackTrace, "Selection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each toolbox button's Tag names the control to draw next. The "Pointer" tag clears
    ''' ToolBoxItem, returning the designer to plain selection.
    ''' </summary>
    Private Sub tlbARToolbox_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbARToolbox.ButtonClick
        If e.Button.Tag.ToString <> "Pointer" Then
            objDesigner.ToolBoxItem = e.Button.Tag.ToString
        Else
            objDesigner.ToolBoxItem = Nothing
        End If
    End Sub

    Private Sub tlbReport_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbReport.ButtonClick
        executeReportAction(e.Button.Tag.ToString, e)
    End Sub
    ''' <summary>
    ''' Maps a report toolbar Tag to the matching designer action. Unknown tags do nothing. Failures
    ''' are shown rather than raised, and the e parameter is not read.
    ''' </summary>
    Private Sub executeReportAction(ByVal action As String, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        Try
            Select Case action
                Case "ViewGrid"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.ToggleGrid)
                Case "ReorderGroups"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.ReOrderGroups)
                Case "Bold"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.FontBold)
                Case "Italic"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.FontItalic)
                Case "Underline"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.FontUnderline)
                Case "AlignRight"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.ParaRight)
                Case "Center"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.ParaCenter)
                Case "AlignLeft"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.ParaLeft)
                Case "Justify"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.ParaJustify)
                Case "Bullets"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.FormatBullets)
                Case "DecreaseIndent"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.FormatDecreaseIndent)
                Case "IncreaseIndent"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.FormatIncreaseIndent)
                Case "EditScript"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.ViewCode)
                Case "ReportSettings"
                    objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.ReportSettings)
            End Select
        Catch exe As Exception
            MessageBox.Show(Me, exe.Message, "Action Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Applies the font only when the combo holds a name, so blanking it in selChangeReportToolbar
    ''' does not reset the selection's fonts.
    ''' </summary>
    Private Sub cmbFonts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFonts.SelectedIndexChanged
        If cmbFonts.Text <> "" Then
            setFont()
        End If
    End Sub
    Private Sub cmbFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFontSize.SelectedIndexChanged
        If cmbFontSize.Text <> "" Then
            setFont()
        End If
    End Sub
    Private Sub cmbClassName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClassName.SelectedIndexChanged
        If cmbClassName.Text <> "" Then
            setClassName()
        End If
    End Sub

    ''' <summary>
    ''' Gives every selected TextBox, Label and CheckBox the font named in cmbFonts. The size comes
    ''' from cmbFontSize, or from this form's own Font.Size when that box is empty. Other control
    ''' types are left alone.
    ''' </summary>
    Private Sub setFont()
        For i = 0 To objDesigner.Selection.Count - 1
            ctl = objDesigner.Selection.Item(i).GetType().ToString()
            If ctl.IndexOf("TextBox") > 0 Or _
                ctl.IndexOf("CheckBox") > 0 Or _
                ctl.IndexOf("Label") > 0 Then

                Select Case ctl
                    Case "DataDynamics.ActiveReports.TextBox"
                        ' Long.Parse throws on text that is not a whole number, such as "10.5"
                        ' typed into the box.
                        If cmbFontSize.Text <> "" Then
                            CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.TextBox).Font = _
                                New Font(cmbFonts.Text, Long.Parse(cmbFontSize.Text))
                        Else
                            CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.TextBox).Font = _
                                New Font(cmbFonts.Text, Font.Size)
                        End If
                    Case "DataDynamics.ActiveReports.Label"
                        If cmbFontSize.Text <> "" Then
                            CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.Label).Font = _
                                New Font(cmbFonts.Text, Long.Parse(cmbFontSize.Text))
                        Else
                            CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.Label).Font = _
                                New Font(cmbFonts.Text, Font.Size)
                        End If
                    Case "DataDynamics.ActiveReports.CheckBox"
                        If cmbFontSize.Text <> "" Then
                            CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.CheckBox).Font = _
                                New Font(cmbFonts.Text, Long.Parse(cmbFontSize.Text))
                        Else
                            CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.CheckBox).Font = _
                                New Font(cmbFonts.Text, Font.Size)
                        End If
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the style name from cmbClassName on every selected TextBox, Label and CheckBox. Other
    ''' selected objects are not changed.
    ''' </summary>
    Private Sub setClassName()
        For i = 0 To objDesigner.Selection.Count - 1
            ctl = objDesigner.Selection.Item(i).GetType().ToString()
            If ctl.IndexOf("TextBox") > 0 Or _
                ctl.IndexOf("CheckBox") > 0 Or _
                ctl.IndexOf("Label") > 0 Then

                Select Case ctl
                    Case "DataDynamics.ActiveReports.TextBox"
                        CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.TextBox).ClassName = cmbClassName.Text
                    Case "DataDynamics.ActiveReports.Label"
                        CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.Label).ClassName = cmbClassName.Text
                    Case "DataDynamics.ActiveReports.CheckBox"
                        CType(objDesigner.Selection.Item(i), DataDynamics.ActiveReports.CheckBox).ClassName = cmbClassName.Text
                End Select
            End If
        Next
    End Sub


    ''' <summary>
    ''' Refreshes each report toolbar button that has a Tag from the designer's state, setting
    ''' Enabled and Pushed through setStatus.
    ''' </summary>
    Private Sub objDesigner_StatusChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles objDesigner.StatusChanged
        Dim btn As ToolBarButton
        For i = 0 To tlbReport.Buttons.Count - 1
            btn = New ToolBarButton
            btn = tlbReport.Buttons(i)
            If Not btn.Tag Is Nothing Then
                setStatus(CType(btn.Tag, String), btn)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Asks the designer whether the tagged action is available and whether it is currently on. The
    ''' answers set the button's Enabled and Pushed states.
    ''' </summary>
    Private Sub setStatus(ByVal action As String, ByVal toolbutton As ToolBarButton)
        Dim actionVal As DataDynamics.ActiveReports.Design.DesignerAction
        actionVal = New DataDynamics.ActiveReports.Design.DesignerAction
        actionVal = getActionFromString(action)
        toolbutton.Enabled = objDesigner.QueryActionEnabled(actionVal)
        toolbutton.Pushed = objDesigner.QueryActionChecked(actionVal)
    End Sub

    ''' <summary>
    ''' Turns a report toolbar Tag into its DesignerAction. A tag with no case returns the enum's
    ''' zero value, because returnVal starts as New DesignerAction.
    ''' </summary>
    Private Function getActionFromString(ByVal action As String) As DataDynamics.ActiveReports.Design.DesignerAction
        Dim returnVal As New DataDynamics.ActiveReports.Design.DesignerAction
        Select Case action
            Case "Bold"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.FontBold
            Case "Italic"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.FontItalic
            Case "Underline"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.FontUnderline
            Case "Bullets"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.FormatBullets
            Case "IncreaseIndent"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.FormatIncreaseIndent
            Case "DecreaseIndent"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.FormatDecreaseIndent
            Case "EditScript"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.ViewCode
            Case "ReorderGroups"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.ReOrderGroups
            Case "ViewGrid"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.ToggleGrid
            Case "AlignLeft"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.ParaLeft
            Case "Center"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.ParaCenter
            Case "AlignRight"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.ParaRight
            Case "Justify"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.ParaJustify
            Case "ReportSettings"
                returnVal = DataDynamics.ActiveReports.Design.DesignerAction.ReportSettings
        End Select
        Return returnVal
    End Function

    ''' <summary>
    ''' Enables layout buttons by selection size. With one control only grid snapping, centering and
    ''' z-order are enabled. Two controls add alignment, same-size and remove-space actions. Three
    ''' or more also add the increase, decrease and equalize-spacing actions. With nothing selected
    ''' all of them are disabled.
    ''' </summary>
    Private Sub setModes(ByVal tbModes As toolbarModes)
        ' Suspending layout lets the many Enabled changes apply as one batch until ResumeLayout.
        Me.SuspendLayout()

        Select Case tbModes
            Case toolbarModes.multiControls
                tbbAlignBottoms.Enabled = True
                tbbAlignCenters.Enabled = True
                tbbAlignLefts.Enabled = True
                tbbAlignMiddles.Enabled = True
                tbbAlignRights.Enabled = True
                tbbAligntoGrid.Enabled = True
                tbbAlignTops.Enabled = True
                tbbBringToFront.Enabled = True
                tbbCenterHoriz.Enabled = True
                tbbCenterVert.Enabled = True
                tbbDecreaseHorizSpace.Enabled = True
                tbbDecreaseVertSpace.Enabled = True
                tbbIncreaseHorizSpace.Enabled = True
                tbbIncreaseVertSpace.Enabled = True
                tbbMakeHorizSpaceEqual.Enabled = True
                tbbMakeSameHeight.Enabled = True
                tbbMakeSameSize.Enabled = True
                tbbMakeSameWidth.Enabled = True
                tbbMakeVertSpaceEqual.Enabled = True
                tbbRemoveHorizSpace.Enabled = True
                tbbRemoveVertSpace.Enabled = True
                tbbSendToBack.Enabled = True
                tbbSizeToGrid.Enabled = True
            Case toolbarModes.twoControls
                tbbAlignBottoms.Enabled = True
                tbbAlignCenters.Enabled = True
                tbbAlignLefts.Enabled = True
                tbbAlignMiddles.Enabled = True
                tbbAlignRights.Enabled = True
                tbbAligntoGrid.Enabled = True
                tbbAlignTops.Enabled = True
                tbbBringToFront.Enabled = True
                tbbCenterHoriz.Enabled = True
                tbbCenterVert.Enabled = True
                tbbDecreaseHorizSpace.Enabled = False
                tbbDecreaseVertSpace.Enabled = False
                tbbIncreaseHorizSpace.Enabled = False
                tbbIncreaseVertSpace.Enabled = False
                tbbMakeHorizSpaceEqual.Enabled = False
                tbbMakeSameHeight.Enabled = True
                tbbMakeSameWidth.Enabled = True
                tbbMakeSameSize.Enabled = True
                tbbMakeVertSpaceEqual.Enabled = False
                tbbRemoveHorizSpace.Enabled = True
                tbbRemoveVertSpace.Enabled = True
                tbbSendToBack.Enabled = True
                tbbSizeToGrid.Enabled = True
            Case toolbarModes.singleControl
                tbbAlignBottoms.Enabled = False
                tbbAlignCenters.Enabled = False
                tbbAlignLefts.Enabled = False
                tbbAlignMiddles.Enabled = False
                tbbAlignRights.Enabled = False
                tbbAligntoGrid.Enabled = True
                tbbAlignTops.Enabled = False
                tbbCenterHoriz.Enabled = True
                tbbCenterVert.Enabled = True
                tbbDecreaseVertSpace.Enabled = False
                tbbIncreaseVertSpace.Enabled = False
                tbbDecreaseHorizSpace.Enabled = False
                tbbIncreaseHorizSpace.Enabled = False
                tbbMakeHorizSpaceEqual.Enabled = False
                tbbMakeSameHeight.Enabled = False
                tbbMakeSameSize.Enabled = False
                tbbMakeSameWidth.Enabled = False
                tbbMakeVertSpaceEqual.Enabled = False
                tbbRemoveHorizSpace.Enabled = False
                tbbRemoveVertSpace.Enabled = False
                tbbSendToBack.Enabled = True
                tbbSizeToGrid.Enabled = True
                tbbBringToFront.Enabled = True
            Case toolbarModes.noControls
                tbbAlignBottoms.Enabled = False
                tbbAlignCenters.Enabled = False
                tbbAlignLefts.Enabled = False
                tbbAlignMiddles.Enabled = False
                tbbAlignRights.Enabled = False
                tbbAligntoGrid.Enabled = False
                tbbAlignTops.Enabled = False
                tbbBringToFront.Enabled = False
                tbbCenterHoriz.Enabled = False
                tbbCenterVert.Enabled = False
                tbbDecreaseHorizSpace.Enabled = False
                tbbDecreaseVertSpace.Enabled = False
                tbbIncreaseHorizSpace.Enabled = False
                tbbIncreaseVertSpace.Enabled = False
                tbbMakeHorizSpaceEqual.Enabled = False
                tbbMakeSameHeight.Enabled = False
                tbbMakeSameSize.Enabled = False
                tbbMakeSameWidth.Enabled = False
                tbbMakeVertSpaceEqual.Enabled = False
                tbbRemoveHorizSpace.Enabled = False
                tbbRemoveVertSpace.Enabled = False
                tbbSendToBack.Enabled = False
                tbbSizeToGrid.Enabled = False
        End Select
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Layout toolbar: the button's Tag picks the action. Unlike executeReportAction, nothing here
    ''' catches exceptions.
    ''' </summary>
    Private Sub tlbLayout_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbLayout.ButtonClick
        executeLayoutAction(e.Button.Tag.ToString)
    End Sub

    Private Sub executeLayoutAction(ByVal actionTool As String)
        Select Case actionTool
            Case "BringToFront"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.BringToFront)
            Case "SendToBack"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.Sendtoback)
            Case "MakeSameHeight"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.SameHeight)
            Case "MakeSameWidth"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.SameWidth)
            Case "MakeSameSize"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.SameSize)
            Case "AlignTops"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.Tops)

            Case "AlignBottoms"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.Bottoms)
            Case "AlignLefts"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.Lefts)
            Case "AlignRights"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.Rights)
            Case "AlignMiddles"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.Middles)
            Case "AlignCenters"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.Centers)
            Case "AligntoGrid"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.AligntoGrid)
            Case "MakeHorizSpaceEqual"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.HorizSpaceEq)
            Case "IncreaseHorizSpace"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.HorizSpaceIncr)
            Case "DecreaseHorizSpace"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.HorizSpaceDecr)
            Case "MakeVertSpaceEqual"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.VerticalSpaceEq)
            Case "IncreaseVertSpace"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.VerticalSpaceIncr)
            Case "DecreaseVertSpace"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.VerticalSpaceDecr)
            Case "CenterHoriz"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.CenterHor)
            Case "CenterVert"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.CenterVert)
            Case "RemoveHorizSpace"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.HorizSpaceRemove)
            Case "RemoveVertSpace"
                objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.VerticalSpaceRemove)

        End Select
    End Sub

    ''' <summary>
    ''' Runs on every selection change, in order: the font and style combos, then the layout
    ''' buttons, then the property grid. Each reads the selection independently.
    ''' </summary>
    Private Sub objDesigner_SelectionChanged() Handles objDesigner.SelectionChanged
        selChangeReportToolbar()
        selChangeLayoutToolbar()
        selChangePropGrid()

    End Sub

    ''' <summary>
    ''' Write-only trigger whose assigned value is ignored: it reloads the form and designer from
    ''' mobjDataSet. With no reports it starts a blank report with an XML data source. Otherwise
    ''' each report's fields and layout are loaded in turn, so with several reports the last one
    ''' wins.
    ''' </summary>
    Private WriteOnly Property DataSet() As DataSet
        Set(ByVal value As DataSet)
            Dim objReport As ReportDataSet.Report
            Dim memStr As MemoryStream
            Dim doc As XmlDocument

            objDesigner.Report.Script = "" 'Prevents Clear Event from being called and report should be null...

            txtName.Text = ""
            txtDescription.Text = ""
            txtOverRide.Text = ""
            chkAllData.Checked = False
            chkDateRange.Checked = False
            chkQuery.Checked = False
            txtPath.Text = ""
            ' A blank report has no saved data source, so one is created here. Later code casts
            ' DataSource to XMLDataSource and relies on it existing.
            If mobjDataSet.Reports.Count = 0 Then
                objDesigner.NewReport()
                objDesigner.Report.DataSource = New DataDynamics.ActiveReports.DataSources.XMLDataSource()
                cboContext.SelectedIndex = DefaultIndexContext
                cboData.SelectedIndex = 0
            End If

            ' Setting chkAllData.Checked fires its handler when the value changes, so
            ' WriteTempFile may run here with the cboData value left from before.
            For Each objReport In mobjDataSet.Reports
                txtName.Text = objReport.Code
                txtDescription.Text = objReport.Description
                cboContext.Text = objReport.Context
                txtOverRide.Text = objReport.Override
                chkAllData.Checked = objReport.AllData
                chkDateRange.Checked = objReport.DateRange
                chkQuery.Checked = objReport.Query
                doc = New XmlDocument
                ' With no resolver, external references in the stored XML are not fetched while
                ' parsing.
                doc.XmlResolver = Nothing
                ' Reverses the "]]>" to "]]&gt;" escaping applied whenever the report XML is
                ' stored.
                doc.LoadXml(Replace(objReport.XmlText, "]]&gt;", "]]>"))
                ' The parsed document is saved into memory and rewound, because LoadReport reads
                ' the layout from a stream.
                memStr = New MemoryStream
                doc.Save(memStr)
                memStr.Position = 0
                objDesigner.LoadReport(memStr)
                memStr.Close()
                ' If cboData already has the target index, SelectedIndexChanged will not fire.
                ' WriteTempFile is then called directly so the sample file still matches this
                ' report. Otherwise changing the index triggers it.
                If cboData.SelectedIndex = DataSetTypeToDataIndex(objReport.DataSetType) Then
                    WriteTempFile()  'Routine to generate an xml file with valid structure
                Else
                    cboData.SelectedIndex = DataSetTypeToDataIndex(objReport.DataSetType)
                End If
            Next
            ' Shows the loaded data source's RecordsetPattern. txtPath_Leave writes edits back.
            txtPath.Text = CType(objDesigner.Report.DataSource, XMLDataSource).RecordsetPattern
        End Set
    End Property
    ''' <summary>
    ''' Getter returns the loaded record. The setter reads the record through Utility.ReadExecute,
    ''' loads it into the designer, then re-serializes the designer into XmlText and accepts the
    ''' result. That makes the stored baseline look exactly like what IData_LoadDataSet produces on
    ''' save, so IRecord_Compare only sees real edits.
    ''' </summary>
    Private Property IData_DataSet() As System.Data.DataSet Implements _Interface.IData.DataSet
        Get
            Return mobjDataSet
        End Get
        Set(ByVal Value As System.Data.DataSet)
            Dim objReport As ReportDataSet.Report
            Dim recordsetPattern As String
            Dim memStr As MemoryStream
            Dim txtr As StreamReader

            mobjDataSet = Utility.ReadExecute(False, Modules.Report, Value, DataSetType.Report, 19, "", "")
            For Each objReport In mobjDataSet.Reports
                ' Converts literal "/r/n" text in the stored XML into line feeds before the layout
                ' is parsed.
                objReport.XmlText = Replace(objReport.XmlText, "/r/n", Chr(10))
            Next
            ' Accepting here keeps the conversion from counting as a pending change.
            mobjDataSet.AcceptChanges()
            Me.DataSet = Nothing  'Set interface to object to null to enable caching of changes AND loading of information

            ' Despite its name, recordsetPattern holds the current FileURL. It is restored after
            ' the save below.
            recordsetPattern = CType(objDesigner.Report.DataSource, XMLDataSource).FileURL
            ' While saving, the URL is "" for Nop or a fixed "C:\$$$.xml", matching
            ' IData_LoadDataSet. The per-user temp path never reaches the stored layout.
            CType(objDesigner.Report.DataSource, XMLDataSource).FileURL = IIf(cboData.SelectedIndex = 0, "", "C:\$$$.xml")

            ' Serializes the just-loaded layout and escapes "]]>" as "]]&gt;", in the same format
            ' IData_LoadDataSet stores.
            memStr = New MemoryStream()
            objDesigner.SaveReport(memStr)
            memStr.Position() = 0
            txtr = New StreamReader(memStr)
            For Each objReport In mobjDataSet.Reports
                objReport.XmlText = Replace(txtr.ReadToEnd, "]]>", "]]&gt;")
            Next
            mobjDataSet.AcceptChanges()

            ' The per-user temp file URL is put back so the designer keeps its sample data.
            CType(objDesigner.Report.DataSource, XMLDataSource).FileURL = recordsetPattern
            DisplayAdjust()
        End Set
    End Property
    ''' <summary>
    ''' Nothing is cleared here. Reloading happens through the DataSet properties.
    ''' </summary>
    Private Sub IData_Clear() Implements _Interface.IData.Clear

    End Sub
    ''' <summary>
    ''' Copies the form's current values and the designer's layout into the first report of the
    ''' given data set, adding a report if it has none. When the name and description are both
    ''' blank, all changes to that data set are rejected.
    ''' </summary>
    Private Sub IData_LoadDataSet(ByVal objDataSet As System.Data.DataSet) Implements _Interface.IData.LoadDataSet
        Dim objLoadDataSet As ReportDataSet
        Dim objReport As ReportDataSet.Report
        Dim blnChanged As Boolean
        Dim memStr As MemoryStream
        Dim txtr As StreamReader
        Dim strFileURL As String

        objLoadDataSet = CType(objDataSet, ReportDataSet)
        If objLoadDataSet.Reports.Count <> 0 Then
            objReport = objLoadDataSet.Reports(0)
        Else
            objReport = objLoadDataSet.Reports.NewReport
            objLoadDataSet.Reports.AddReport(objReport)
        End If
        ' A report with blank name and description is treated as untouched. Trailing spaces alone
        ' count as blank.
        blnChanged = Len(RTrim(txtName.Text)) <> 0 Or _
                        Len(RTrim(txtDescription.Text)) <> 0
        objReport.Code = RTrim(txtName.Text)
        objReport.Description = RTrim(txtDescription.Text)
        objReport.Context = cboContext.Text
        objReport.Override = RTrim(txtOverRide.Text)
        ' The stored type comes from the cboData position. For example, OmdCds is saved as -1 and
        ' Nop as 0.
        objReport.DataSetType = DataIndexToDataSetType(cboData.SelectedIndex)
        objReport.AllData = chkAllData.Checked
        objReport.DateRange = chkDateRange.Checked
        objReport.Query = chkQuery.Checked
        strFileURL = CType(objDesigner.Report.DataSource, XMLDataSource).FileURL
        ' The URL is swapped to "" or the fixed "C:\$$$.xml" while the layout is saved, so the
        ' stored XML does not depend on the user's profile folder. It is restored after.
        CType(objDesigner.Report.DataSource, XMLDataSource).FileURL() = IIf(cboData.SelectedIndex = 0, "", "C:\$$$.xml")

        memStr = New MemoryStream()
        objDesigner.SaveReport(memStr)
        memStr.Position() = 0
        txtr = New StreamReader(memStr)
        ' "]]>" is stored as "]]&gt;", and loading in the DataSet property reverses this.
        objReport.XmlText = Replace(txtr.ReadToEnd, "]]>", "]]&gt;")
        CType(objDesigner.Report.DataSource, XMLDataSource).FileURL = strFileURL

        ' RejectChanges undoes every pending edit in the data set, including a report row added
        ' above.
        If Not blnChanged Then
            objLoadDataSet.RejectChanges()
        End If
    End Sub

    ''' <summary>
    ''' Builds mobjLoadDataSet from a copy of the baseline plus the form's values, then lets
    ''' DataProcess.Compare judge whether they differ. This also prepares the copy that IRecord_Save
    ''' and IRecord_Delete use.
    ''' </summary>
    Private Function IRecord_Compare() As Boolean Implements _Interface.IRecord.Compare
        mobjLoadDataSet = CType(mobjDataSet.Copy, ReportDataSet)
        IData_LoadDataSet(mobjLoadDataSet)
        Return (New DataProcess).Compare(mobjLoadDataSet)
    End Function
    ''' <summary>
    ''' Works on mobjLoadDataSet, which is filled only by IRecord_Compare.
    ''' </summary>
    Private Function IRecord_Delete() As Boolean Implements _Interface.IRecord.Delete
        Return Utility.DeleteExecute(mobjLoadDataSet, Me)
    End Function
    ''' <summary>
    ''' Returns "Report, " followed by the last report's code, or "Report, New" when there is no
    ''' report or the code is empty. Len of an unset string is 0.
    ''' </summary>
    Private Function IRecord_Description() As String Implements _Interface.IRecord.Description
        Dim strCode As String
        Dim objReport As ReportDataSet.Report

        For Each objReport In mobjDataSet.Reports
            strCode = objReport.Code
        Next
        If Len(strCode) = 0 Then
            strCode = "New"
        End If
        Return "Report, " + strCode
    End Function
    ''' <summary>
    ''' No statements: the function returns Nothing.
    ''' </summary>
    Private Function IRecord_FetchData(ByVal objDataRow As System.Data.DataRow, _
                   ByVal intViewIndex As Integer, _
                   ByVal intOperation As Integer, _
                   ByVal dtmBegDate As Date, _
                   ByVal dtmEndDate As Date, _
                   ByVal strFilter As String) As System.Data.DataSet Implements _Interface.IRecord.FetchData

    End Function
    ''' <summary>
    ''' Copying is always allowed. IRecord_Copy turns the current layout into a new record.
    ''' </summary>
    Private Function IRecord_OkCOpy() As Boolean Implements _Interface.IRecord.OkCOpy
        Return True
    End Function
    Private Function IRecord_OkDelete() As Boolean Implements _Interface.IRecord.OkDelete
        Return Utility.OkDeleteExecute(mobjDataSet)
    End Function
    ''' <summary>
    ''' No value is assigned, so it returns False.
    ''' </summary>
    Private Function IRecord_Print(ByVal intPrintType As Integer) As Boolean Implements _Interface.IRecord.Print
        'StandardMenus are enabled to handle this call
    End Function
    ''' <summary>
    ''' Saves mobjLoadDataSet against the baseline mobjDataSet through Utility.WriteExecute. On
    ''' success the tree and name fields are refreshed and True is returned. On failure it falls
    ''' through and returns False.
    ''' </summary>
    Private Function IRecord_Save() As Boolean Implements _Interface.IRecord.Save
        If Utility.WriteExecute(DataSetType.Report, mobjLoadDataSet, Me, Nothing, mobjDataSet, mblnOverRide, Nothing, 0, False, 0, Nothing, False) Then
            DisplayAdjust()
            Return True
        End If
    End Function
    ''' <summary>
    ''' Keeps the designer's layout but clears the name and swaps in an empty ReportDataSet. The
    ''' next save creates a new record, and DisplayAdjust unlocks the name and context because no
    ''' report exists yet.
    ''' </summary>
    Private Sub IRecord_Copy() Implements _Interface.IRecord.Copy
        txtName.Text = ""
        ' Constraints are off on the empty data set before IData_LoadDataSet adds a report to it.
        mobjDataSet = New ReportDataSet
        mobjDataSet.EnforceConstraints = False
        DisplayAdjust()
    End Sub
    'Only refresh the data sources.
    Private Sub IRecord_Refresh() Implements _Interface.IRecord.Refresh
        ' Utility.RefreshExecute receives the baseline record and this form.
        Utility.RefreshExecute(mobjDataSet, Me)
    End Sub
    ''' <summary>
    ''' Reloads the form and designer from the baseline, discarding edits made since the last load
    ''' or save.
    ''' </summary>
    Private Sub IRecord_Undo() Implements _Interface.IRecord.Undo
        Me.DataSet = Nothing
        DisplayAdjust()
    End Sub

    ''' <summary>
    ''' When HeroApplication.ClosingForm does not cancel, the IData setter is given Nothing. The
    ''' form then reloads from whatever Utility.ReadExecute returns for no input.
    ''' </summary>
    Private Sub mnuNewReport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not HeroApplication.ClosingForm(Me) Then
            CType(Me, _Interface.IData).DataSet = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Opens the FindReport search with wildcard matching. After OK, if ClosingForm does not
    ''' cancel, the found record is loaded through the IData setter under a wait cursor. The dialog
    ''' is disposed whatever the outcome.
    ''' </summary>
    Private Sub mnuOpenDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objData As FindReport
        objData = New FindReport
        objData.Wild() = True
        If objData.ShowDialog() = DialogResult.OK Then
            ' DoEvents processes pending messages after the dialog closes, before ClosingForm and
            ' the slow reload run.
            Application.DoEvents()
            If Not HeroApplication.ClosingForm(Me) Then
                Application.DoEvents()
                HeroApplication.WaitCursor(True)
                ' Reloads the current record first. The IData setter then replaces it with the
                ' found one.
                Me.DataSet = Nothing
                CType(Me, _Interface.IData).DataSet = CType(objData, _Interface.IData).DataSet
                HeroApplication.WaitCursor(False)
            End If
        End If
        objData.Dispose()
    End Sub
    ''' <summary>
    ''' File open and save go straight through the designer's own actions and do not touch the
    ''' database record.
    ''' </summary>
    Private Sub mnuOpenFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.Open)
    End Sub
    Private Sub mnuSaveDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HeroApplication.Save()
    End Sub
    Private Sub mnuSaveFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        objDesigner.ExecuteAction(DataDynamics.ActiveReports.Design.DesignerAction.Save)
    End Sub
    ''' <summary>
    ''' Refreshes the application tree for this form. The name and context controls are enabled only
    ''' while mobjDataSet holds no report, so an existing report's code and context cannot be
    ''' changed.
    ''' </summary>
    Private Sub DisplayAdjust()
        HeroApplication.RefreshTree(Me)
        lblName.Enabled = mobjDataSet.Reports.Count = 0  'New report added to the DataSet
        txtName.Enabled = lblName.Enabled
        lblContext.Enabled = lblName.Enabled
        cboContext.Enabled = lblName.Enabled

    End Sub

#End Region

End Class

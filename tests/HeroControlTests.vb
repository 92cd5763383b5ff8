Imports System.Reflection
Imports System.Windows.Forms
Imports HeroClass
Imports Microsoft.Win32

''' <summary>
''' HeroControl's report runner as the client's report wrapper calls it: the layout stored on the
''' server, run over the data and exported to the file asked for.
''' </summary>
Public Class ReportTests
    Implements IClassFixture(Of ServerHost)

    ''' <summary>
    ''' A minimal stored layout: records come from /Root/Patients/Patient, the header has a title
    ''' label plus txtBegDate and txtCriteria0, which the run fills with the begin date and the
    ''' "Ontario" text, and the detail section binds LastName and FirstName.
    ''' </summary>
    Private Const Layout As String = _
        "<Report><StyleSheet><Style Name=""Normal"" /></StyleSheet>" & _
        "<DataSource RecordsetPattern=""/Root/Patients/Patient"" />" & _
        "<Sections><Section Type=""ReportHeader"" Name=""ReportHeader"">" & _
        "<Control Type=""Label"" Name=""lblTitle"" Text=""Patients from"" />" & _
        "<Control Type=""TextBox"" Name=""txtBegDate"" /><Control Type=""TextBox"" Name=""txtCriteria0"" /></Section>" & _
        "<Section Type=""Detail"" Name=""Detail""><Control Type=""TextBox"" Name=""txtLastName"" DataField=""LastName"" />" & _
        "<Control Type=""TextBox"" Name=""txtFirstName"" DataField=""FirstName"" /></Section></Sections></Report>"

    ''' <summary>
    ''' The shared server host from the class fixture; the proxy and the client site are both
    ''' pointed at its Url.
    ''' </summary>
    Private ReadOnly mobjHost As ServerHost

    Public Sub New(ByVal objHost As ServerHost)
        mobjHost = objHost
    End Sub

    ''' <summary>
    ''' As the report wrapper: Initialize on a thread of its own (an error would wait in a message box).
    ''' </summary>
    Private Shared Sub Run(ByVal strCode As String, ByVal objData As DataSet, ByVal intPrintType As Integer, ByVal strPathNFile As String)
        ' Each call builds a new Report and blocks in Initialize; the 60-second Join fails the
        ' test instead of letting it hang when an error box waits for an answer.
        Dim objThread As New Threading.Thread(Sub() Call New HeroControl.Report().Initialize(strCode, "List", objData, intPrintType, _
            "", 1, Nothing, True, True, strPathNFile, #1/2/2020#, #12/30/1899#, "Ontario", "", False))
        ' As a background thread, a report stuck on a message box cannot keep the test process
        ' running.
        objThread.IsBackground = True
        objThread.Start()
        Assert.True(objThread.Join(60000), "the report did not finish")
    End Sub

    <Fact>
    Public Sub LayoutFromTheServerRunsOverTheDataIntoPdfAndText()
        ' A fresh code for each run, "Test" plus 12 hex characters, so the Add never collides with
        ' a layout stored by an earlier run.
        Dim strCode As String = "Test" & Guid.NewGuid.ToString("N").Substring(0, 12)
        Dim objReports As New ReportDataSet
        ' Constraints are off so the new row can be added before its required columns are filled.
        objReports.EnforceConstraints = False
        Dim objReport As ReportDataSet.Report = objReports.Reports.NewReport
        objReports.Reports.AddReport(objReport)
        objReport.Code = strCode
        objReport.Context = "List"
        objReport.XmlText = Layout
        Dim objMessage As New HeroMessage
        objMessage.InDataSet = DataSetType.Report
        objMessage.Operation = Operation.Add
        ' The report set is compacted before it goes out as the message's XML data.
        objMessage.Data = New Xml.XmlDataDocument(New DataProcess().Compact(objReports))
        Dim objProxy As New Proxy
        objProxy.Url = mobjHost.Url
        ' Execute stores the layout on the server; any failure surfaces here as an exception,
        ' before either report runs.
        objProxy.Execute(objMessage)

        ' The client's own proxy finds the site through its settings, pointed at the host for this test.
        Dim objClientSite As New ClientSite(mobjHost.Url)

        Dim objData As New DataSet("Patients")
        ' The namespace of the typed patients set, as the client's own data carries it.
        objData.Namespace = "http://tempuri.org/PatientsDataSet.xsd"
        Dim objTable As DataTable = objData.Tables.Add("Patient")
        objTable.Columns.Add("LastName")
        objTable.Columns.Add("FirstName")
        objTable.Rows.Add("Smith", "Anna")
        objTable.Rows.Add("Jones", "Bob")
        ' GetTempFileName creates empty files, and the report runs write their exports over them.
        Dim strPdf As String = IO.Path.GetTempFileName()
        Dim strText As String = IO.Path.GetTempFileName()

        Try
            ' PDF first, then text; each is a full run that must finish within the join timeout.
            Run(strCode, objData, PrintType.PdfAttachment, strPdf)
            Run(strCode, objData, PrintType.Text, strText)
        Finally
            ' The client site is disposed even when a run fails or times out.
            objClientSite.Dispose()
        End Try

        Dim strLines As String() = IO.File.ReadAllLines(strText)
        ' Exactly three lines: the header, then one line per patient row in row order.
        Assert.Equal(3, strLines.Length)
        ' The begin date and the criteria text follow the title; the pattern allows the date with
        ' or without leading zeros, depending on the culture's short date format.
        Assert.Matches("^Patients from +0?1/0?2/2020 +Ontario$", strLines(0))
        Assert.Matches("^Smith +Anna$", strLines(1))
        Assert.Matches("^Jones +Bob$", strLines(2))
        ' The PDF is read as text so that its page text, stored uncompressed, can be searched for
        ' the names.
        Dim strPdfText As String = IO.File.ReadAllText(strPdf, Text.Encoding.GetEncoding(28591))
        Assert.StartsWith("%PDF", strPdfText)
        Assert.Contains("Smith", strPdfText)
        Assert.Contains("Jones", strPdfText)
    End Sub

End Class

''' <summary>HeroControl's amount and date editors: what they accept, refuse and show.</summary>
Public Class EditorTests

    ''' <summary>
    ''' Calls a protected On... handler through reflection, picked by the exact runtime type of
    ''' objArgs, so the control reacts as it would to a real event, with no input device involved.
    ''' </summary>
    Private Shared Sub Raise(ByVal objControl As Control, ByVal strMethod As String, ByVal objArgs As EventArgs)
        objControl.GetType().GetMethod(strMethod, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Type() {objArgs.GetType()}, Nothing).Invoke(objControl, New Object() {objArgs})
    End Sub

    <Fact>
    Public Sub AmountIsTypedPlainWithinItsLimitsAndShownFormatted()
        Using objEditor As New HeroControl.AmtEditor
            ' The editor's first child is the text box in which typing and formatting take place.
            Dim txtMain As TextBox = CType(objEditor.Controls(0), TextBox)
            Dim intChanged As Integer
            AddHandler objEditor.ValueChanged, Sub() intChanged += 1

            objEditor.Value = 1234.5D
            Raise(objEditor, "OnLeave", EventArgs.Empty)
            ' Leaving shows the value with thousands separators and two decimals.
            Assert.Equal("1,234.50", txtMain.Text)

            ' The first key after leaving strips the formatting; digits, "." and backspace go through, others not.
            Dim objKey As New KeyPressEventArgs("7"c)
            ' Raising the key press inserts no character; the test sees only the stripped text and
            ' whether the key was refused.
            Raise(txtMain, "OnKeyPress", objKey)
            Assert.Equal("1234.5", txtMain.Text)
            Assert.False(objKey.Handled)
            objKey = New KeyPressEventArgs("a"c)
            Raise(txtMain, "OnKeyPress", objKey)
            Assert.True(objKey.Handled)

            ' A third decimal or more than 999999 brings back the last accepted text.
            txtMain.Text = "1234.56"
            ' Each assignment runs the text box's own check: "1234.56" is accepted, so it is the
            ' text that the bad entries below fall back to.
            txtMain.Text = "1234.567"
            Assert.Equal("1234.56", txtMain.Text)
            ' Seven digits pass the limit, and "1.2.3" has two points; both bring back "1234.56".
            txtMain.Text = "1000000"
            Assert.Equal("1234.56", txtMain.Text)
            txtMain.Text = "1.2.3"
            Assert.Equal("1234.56", txtMain.Text)

            Raise(objEditor, "OnLeave", EventArgs.Empty)
            Assert.Equal("1,234.56", txtMain.Text)
            ' Value follows the last accepted text, not the rejected entries.
            Assert.Equal(1234.56D, objEditor.Value)
            ' Only two ValueChanged events for the whole sequence, so neither the three rejected
            ' texts nor the key presses raise one each.
            Assert.Equal(2, intChanged)

            ' An amount of a million or more that the program sets is kept.
            objEditor.Value = 1500000D
            ' The million limit applies to typing only; a value set by code is kept as given.
            Assert.Equal(1500000D, objEditor.Value)
        End Using
    End Sub

    <Fact>
    Public Sub DateBeforeTheMinimumOrDeletedReadsAsEmptyAndLeaveTellsOnlyAChange()
        ' The picker sits on a shown form, because a child's Visible reads False while its parent
        ' is not shown.
        Using frmMain As New Form, objPicker As New HeroControl.DatePicker
            frmMain.Controls.Add(objPicker)
            frmMain.Show()
            ' Child 1 is the date picker itself, and child 0 is the panel that shows when the date
            ' is empty.
            Dim dtpMain As DateTimePicker = CType(objPicker.Controls(1), DateTimePicker)
            Dim pnlMain As Panel = CType(objPicker.Controls(0), Panel)
            Dim intChanged As Integer
            AddHandler objPicker.ValueChanged, Sub() intChanged += 1

            objPicker.Value = #3/4/1970#
            Assert.Equal(#3/4/1970#, objPicker.Value)
            ' Without Date1800, a date before the minimum reads back as 12/30/1899, the empty
            ' date.
            objPicker.Value = #5/6/1850#
            Assert.Equal(#12/30/1899#, objPicker.Value)
            ' With Date1800 set, 1850 is accepted, and 12/30/1899 itself still reads back
            ' unchanged.
            objPicker.Date1800 = True
            objPicker.Value = #5/6/1850#
            Assert.Equal(#5/6/1850#, objPicker.Value)
            objPicker.Value = #12/30/1899#
            Assert.Equal(#12/30/1899#, objPicker.Value)

            objPicker.Value = #3/4/1970#
            ' Entering and leaving without an edit raises no ValueChanged and keeps the blank
            ' panel hidden.
            Raise(objPicker, "OnEnter", EventArgs.Empty)
            Raise(objPicker, "OnLeave", EventArgs.Empty)
            Assert.Equal(0, intChanged)
            Assert.False(pnlMain.Visible)

            Raise(objPicker, "OnEnter", EventArgs.Empty)
            Dim objKey As New KeyEventArgs(Keys.Delete)
            ' The picker handles Delete itself, so the key goes no further.
            Raise(dtpMain, "OnKeyDown", objKey)
            Assert.True(objKey.Handled)
            Raise(objPicker, "OnLeave", EventArgs.Empty)
            ' Leave commits the deletion: the value becomes the empty date, the panel shows, and
            ' one change is reported.
            Assert.Equal(#12/30/1899#, objPicker.Value)
            Assert.True(pnlMain.Visible)
            Assert.Equal(1, intChanged)

            ' Delete, then a click on the blank panel: leave tells that the date was cleared.
            objPicker.Value = #3/4/1970#
            Raise(objPicker, "OnEnter", EventArgs.Empty)
            Raise(dtpMain, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            ' A left click at 0,0 on the blank panel after Delete must not undo the clearing;
            ' leave still reports it as the second change.
            Raise(pnlMain, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Raise(objPicker, "OnLeave", EventArgs.Empty)
            Assert.Equal(2, intChanged)
        End Using
    End Sub

End Class

Imports System.Windows.Forms
Imports HeroClass
Imports PelreNex

''' <summary>
''' The licensed jobs of tasks, recalls and the query builder, each from a main window behind its licence (ShowMainLicensed)
''' on a site whose group HERO Administrators holds the test's user (AdminHost): a task assigned to a user of the site,
''' the recalls of a provider's rostered patients, and a query of the provider's patients.
''' </summary>
Public Class TasksRecallsTests
    Implements IClassFixture(Of AdminHost), IDisposable

    ''' <summary>
    ''' Client site opened on the shared host's Url; Dispose releases it last, after the licence row
    ''' it served is deleted.
    ''' </summary>
    Private ReadOnly mobjClientSite As ClientSite
    ''' <summary>
    ''' The licenceid that the INSERT in the constructor returns; Dispose deletes that same row, so
    ''' each instance takes one licence seat and gives it back.
    ''' </summary>
    Private ReadOnly mintSeat As Integer
    Private ReadOnly mobjAnswers As DialogAnswers
    ''' <summary>
    ''' The answer for the next dialog; tests replace it just before the action that opens a dialog,
    ''' and the callback in the constructor reads it only when a form appears.
    ''' </summary>
    Private mobjAnswer As Func(Of Form, Boolean)
    ''' <summary>
    ''' Set by each test from ShowMainLicensed; Dispose disposes it only when a test got that far.
    ''' </summary>
    Private mfrmMain As HeroApplication
    ' a provider's billing number and a last name of this run alone
    Private ReadOnly mstrNo As String = CStr(New Random().Next(100000, 999999))
    ''' <summary>
    ''' Ten hex characters of a new GUID after "Roster", so the rows, folders and files a run makes
    ''' are found by a name no other run uses; tasks and attachments below use it as a prefix.
    ''' </summary>
    Private ReadOnly mstrName As String = "Roster" & Guid.NewGuid.ToString("N").Substring(0, 10)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own seat, name and number,
    ''' while AdminHost is shared by the class.
    ''' </summary>
    Public Sub New(ByVal objHost As AdminHost)
        mobjClientSite = New ClientSite(objHost.Url)
        mintSeat = ClientStartTests.Seat("INSERT INTO licence (""user"", machine) VALUES (@user, @machine) RETURNING licenceid")
        ' The lambda reads mobjAnswer at the time a form is shown, not now, so later assignments
        ' take effect; with no answer set it returns False for every form.
        mobjAnswers = New DialogAnswers(Function(frmForm) mobjAnswer IsNot Nothing AndAlso mobjAnswer(frmForm))
    End Sub

    ''' <summary>
    ''' Order: the main window and its children go first, then the dialog answers, then the licence
    ''' row, and the client site last.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If mfrmMain IsNot Nothing Then mfrmMain.Dispose()
        mobjAnswers.Dispose()
        ClientStartTests.Seat("DELETE FROM licence WHERE licenceid = @licenceid", mintSeat)
        mobjClientSite.Dispose()
    End Sub

    ''' <summary>A File menu command of the main window, enabled; the window it opens.</summary>
    Private Function Menu(ByVal strName As String) As Form
        ' The window returned is whatever MDI child is active after the command; this holds only
        ' for commands that open and activate a child.
        ClickMenu(mfrmMain, strName)
        Return mfrmMain.ActiveMdiChild
    End Function

    ''' <summary>A click or double click of the user on a control (its OnClick or OnDoubleClick).</summary>
    Private Shared Sub Click(ByVal ctlControl As Control, Optional ByVal strEvent As String = "OnClick")
        ' OnClick and OnDoubleClick are protected members of Control, so reflection raises them as
        ' a user would, even on controls without PerformClick, such as a TextBox. DoEvents then
        ' runs the messages the handlers queued.
        GetType(Control).GetMethod(strEvent, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(ctlControl, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>The next find dialog of type T finds by the text in its box strBox, and OK takes what it found.</summary>
    Private Sub FindBy(Of T As Form)(ByVal strBox As String, ByVal strText As String)
        ' Nothing is answered here; the answer waits for the next form, and AnswerFind gets that
        ' form, the box name and the text. A later assignment of mobjAnswer replaces it.
        mobjAnswer = Function(frmF) AnswerFind(Of T)(frmF, strBox, strText)
    End Sub

    ''' <summary>The code strCode picked in a LookUp's list, and every code it offered.</summary>
    Private Function PickLookUp(ByVal strCode As String) As List(Of String)
        ' The list is empty when returned and fills only when a LookUp appears, so the caller
        ' reads it after the click that opens the LookUp.
        Dim lstCodes As New List(Of String)
        mobjAnswer = Function(frmF)
                         ' Any other form is left unanswered by returning False.
                         If Not TypeOf frmF Is LookUp Then Return False
                         Dim ctlLookUp As Grid = Member(Of Grid)(frmF, "ctlGrid")
                         ' Every row's column 0 is recorded; when a code equals strCode the row is
                         ' selected. If several match, the last wins; if none do, the selection
                         ' stays as it was and OK is still clicked.
                         For intIndex As Integer = 0 To ctlLookUp.RowCount - 1
                             lstCodes.Add(CStr(ctlLookUp.Item(intIndex, 0, False)))
                             If lstCodes.Last = strCode Then ctlLookUp.Row = intIndex
                         Next
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Return True
                     End Function
        Return lstCodes
    End Function

    ''' <summary>The query dialog's condition that the patient's last name is this run's.</summary>
    Private Sub QueryByName(ByVal frmQuery As Form)
        ' Takes the first root's child named "Name", then its child "LastName"; First throws if
        ' the tree lacks either, which fails the test.
        Dim trvMain As TreeView = Member(Of TreeView)(frmQuery, "trvMain")
        trvMain.SelectedNode = trvMain.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(objNode) objNode.Text = "Name") _
            .Nodes.Cast(Of TreeNode).First(Function(objNode) objNode.Text = "LastName")
        ' The condition's value is this run's last name, so only the patients this run made can
        ' match.
        Member(Of TextBox)(frmQuery, "txtString").Text = mstrName
        Member(Of Button)(frmQuery, "cmdInclude").PerformClick()
    End Sub

    <Fact>
    Public Sub TaskIsAssignedToAUserOfTheSiteFromItsUserRoleLookUp()
        ' Opens the main window licensed for this feature with these menu commands.
        mfrmMain = ShowMainLicensed("mblnIsCms", "mnuFileNewTask", "mnuFileListTask")
        Dim frmTask As Form = Menu("mnuFileNewTask")
        Member(Of TextBox)(frmTask, "txtDescription").Text = mstrName
        ' The answer is set before cmdAssignee is clicked, since the LookUp is shown during that
        ' click.
        Dim lstOffered As List(Of String) = PickLookUp(Proxy.User)
        Member(Of Button)(frmTask, "cmdAssignee").PerformClick()
        ' the site's users and its roles (the groups of Web.config)
        Assert.Contains("HERO Nurses", lstOffered)
        ' The label shows the code picked in the LookUp, here the test's own user.
        Assert.Equal(Proxy.User, Member(Of Label)(frmTask, "lblAssignee").Text)
        With CType(frmTask, _Interface.IRecord)
            ' AndAlso makes Save run only if Compare returns True; either False fails with the
            ' message.
            Assert.True(.Compare() AndAlso .Save(), "the task was not saved")
        End With
        ' The saved task's assignee row holds the user's code, found through the task's
        ' description.
        Assert.Equal(Proxy.User, RecallsAdminTests.Sql("herocms", "SELECT a.code FROM task t JOIN assigneeuser a ON a.taskid = t.taskid WHERE t.description = @p0", mstrName))

        ' one to the user's role (HERO Administrators), one to another role by another user
        For Each strAssignee As String In {"HERO Administrators", "HERO Nurses"}
            ' Two more tasks, named by their assignee role: one to the role holding the user, one
            ' to a role that does not.
            frmTask = Menu("mnuFileNewTask")
            Member(Of TextBox)(frmTask, "txtDescription").Text = mstrName & " " & strAssignee
            ' The offered codes are not needed here, only the pick.
            PickLookUp(strAssignee)
            Member(Of Button)(frmTask, "cmdAssignee").PerformClick()
            With CType(frmTask, _Interface.IRecord)
                Assert.True(.Compare() AndAlso .Save(), "the task was not saved")
            End With
        Next
        ' The HERO Nurses task's assignor becomes another code, so By Assignor must leave it out.
        RecallsAdminTests.Sql("herocms", "UPDATE assignoruser SET code = 'Someone' WHERE taskid IN (SELECT taskid FROM task WHERE description = @p0)", mstrName & " HERO Nurses")
        ' File›List›Task: the user's tasks, By Role its roles' tasks, By Assignor those the user assigned
        Dim frmTasks As Form = Menu("mnuFileListTask")
        ' Listed sets one box, waits for the list's timer to stop, and returns this run's task
        ' descriptions sorted and joined by "|". The boxes stay as set between calls.
        Dim Listed = Function(strBox As String, blnChecked As Boolean) As String
                         Member(Of CheckBox)(frmTasks, strBox).Checked = blnChecked
                         ' The wait's result is ignored; the assertions on the returned text catch
                         ' a list that did not reload.
                         WaitFor(Function() Not Member(Of Timer)(frmTasks, "objTimer").Enabled)
                         Return String.Join("|", Member(Of TasksDataSet)(frmTasks, "mobjDataSet").Tasks.Cast(Of TasksDataSet.Task).Select(Function(objTask) objTask.Description) _
                             .Where(Function(strDescription) strDescription.StartsWith(mstrName)).OrderBy(Function(strDescription) strDescription))
                     End Function
        ' By Role gives only the task of the user's role, not the HERO Nurses one nor the task
        ' assigned to the user directly.
        Assert.Equal(mstrName & " HERO Administrators", Listed("chkByRole", True))
        ' With By Role cleared, only the task assigned to the user is listed.
        Assert.Equal(mstrName, Listed("chkByRole", False))
        ' By Assignor (By Role still cleared) lists the two tasks whose assignor is still the
        ' user. mstrName sorts before mstrName & " HERO Administrators" because it is a prefix of
        ' it.
        Assert.Equal(mstrName & "|" & mstrName & " HERO Administrators", Listed("chkByAssignor", True))
    End Sub

    <Fact>
    Public Sub TaskFromAnAttachmentKeepsTheAttachmentsNotesAndItsCopyIsATaskOfItsOwn()
        mfrmMain = ShowMainLicensed("mblnIsCms", "mnuFileNewAttachment", "mnuFileListAttachment")
        ' The working provider's number is this run's random number; this test saves no provider
        ' with it.
        SetWorkingProvider(mfrmMain, mstrNo)
        Dim frmAttachment As Form = Menu("mnuFileNewAttachment")
        Member(Of TextBox)(frmAttachment, "txtDescription").Text = mstrName
        ' These notes must survive the task save, as 144 checks.
        Member(Of TemplateEditor)(frmAttachment, "tpeNotes").Data = "Seen " & mstrName
        With CType(frmAttachment, _Interface.IRecord)
            Assert.True(.Compare() AndAlso .Save(), "the attachment was not saved")
        End With
        Dim frmAttachments As Form = Menu("mnuFileListAttachment")
        ' Waits until the list's dataset exists and holds exactly one attachment.
        Assert.True(WaitFor(Function() Member(Of AttachmentsDataSet)(frmAttachments, "mobjDataSet") IsNot Nothing AndAlso _
            Member(Of AttachmentsDataSet)(frmAttachments, "mobjDataSet").Attachments.Count = 1), "the attachment is not listed")
        ' Each call clicks Task... and expects exactly one Task child; Single throws on none or
        ' several, which is why the first task is closed at 145.
        Dim TaskOfTheList = Function() As Form
                                Member(Of Button)(frmAttachments, "cmdTask").PerformClick()
                                Return mfrmMain.MdiChildren.OfType(Of Task).Single
                            End Function
        ' Descriptions of the tasks tied to this attachment through matching identifiers, in
        ' taskid order and joined by "|"; no such task gives a null aggregate.
        Dim Tasks = Function() RecallsAdminTests.Sql("herocms", "SELECT string_agg(t.description, '|' ORDER BY t.taskid) FROM task t " & _
            "JOIN taskno n ON n.taskid = t.taskid JOIN attachmentno a ON a.identifier = n.identifier JOIN attachment r ON r.attachmentid = a.attachmentid " & _
            "WHERE r.description = @p0", mstrName)

        ' the attachment's task, saved: the attachment keeps its notes, the task's before them
        Dim frmTask As Form = TaskOfTheList()
        ' The task's own description; 148 and 154 look for it.
        Member(Of TextBox)(frmTask, "txtDescription").Text = "First"
        With CType(frmTask, _Interface.IRecord)
            Assert.True(.Compare() AndAlso .Save(), "the task was not saved")
        End With
        ' The notes end with the attachment's original text, so the save did not drop it.
        Assert.EndsWith("Seen " & mstrName, CStr(RecallsAdminTests.Sql("herocms", "SELECT notes FROM attachment WHERE description = @p0", mstrName)))
        ' Closed so the next TaskOfTheList finds a single Task child.
        frmTask.Close()
        ' Task... again opens that task; its copy (File›Copy) saved is a second task
        frmTask = TaskOfTheList()
        ' Reopening from the list loads the saved task, not a new blank one.
        Assert.Equal("First", Member(Of TextBox)(frmTask, "txtDescription").Text)
        ' File›Copy applies to the active child, the task just opened.
        ClickMenu(mfrmMain, "mnuFileCopy")
        Member(Of TextBox)(frmTask, "txtDescription").Text = "Second " & mstrName
        With CType(frmTask, _Interface.IRecord)
            Assert.True(.Compare() AndAlso .Save(), "the copy was not saved")
        End With
        ' Only "First" is tied to the attachment: the saved copy is not.
        Assert.Equal("First", Tasks())
        ' The copy exists as its own task, exactly once.
        Assert.Equal(1L, RecallsAdminTests.Sql("herocms", "SELECT count(*) FROM task WHERE description = @p0", "Second " & mstrName))

        ' archived, and its notes changed in the list of archived attachments: it stays archived
        Const ItsStatus As String = "WHERE attachmentid = (SELECT attachmentid FROM attachment WHERE description = @p0)"
        ' Archived directly in the database, behind the list's back.
        RecallsAdminTests.Sql("herocms", "UPDATE status SET code = 'Archive' " & ItsStatus, mstrName)
        ' The current dataset is kept so 162 can wait for a new one, read after the status filter
        ' changes.
        Dim objUnread As AttachmentsDataSet = Member(Of AttachmentsDataSet)(frmAttachments, "mobjDataSet")
        Member(Of ComboBox)(frmAttachments, "cboStatus").Text = "Archive"
        Assert.True(WaitFor(Function() Member(Of AttachmentsDataSet)(frmAttachments, "mobjDataSet") IsNot objUnread AndAlso _
            Member(Of AttachmentsDataSet)(frmAttachments, "mobjDataSet").Attachments.Count = 1), "the attachment is not listed")
        ' The view shows the selected attachment of the reloaded list.
        Dim ctlView As AttachmentView = Member(Of AttachmentView)(frmAttachments, "AttachmentView")
        Assert.Contains("Seen " & mstrName, ctlView.Notes)
        ctlView.Notes = "Archived " & mstrName
        ' The private handler is invoked as if the notes box lost focus, which is when the list
        ' saves its notes.
        GetType(Attachments).GetMethod("AttachmentView_NotesLostFocus", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frmAttachments, Nothing)
        ' Saving the notes left the status as it was.
        Assert.Equal("Archive", RecallsAdminTests.Sql("herocms", "SELECT code FROM status " & ItsStatus, mstrName))
    End Sub

    ''' <summary>File›New›Setup›Provider: the provider of the working provider's number, its role of group 0000, saved.</summary>
    Private Sub SaveProvider()
        ' The provider gets this run's number, and a last name of "Doctor" plus that number.
        Dim frmProvider As Form = Menu("mnuFileNewSetupProvider")
        Member(Of TextBox)(Member(Of Control)(frmProvider, "Demographic"), "txtLastName").Text = "Doctor" & mstrNo
        Member(Of TextBox)(Member(Of Control)(frmProvider, "Demographic"), "txtFirstName").Text = "Dr"
        Member(Of TextBox)(Member(Of Control)(frmProvider, "Demographic"), "txtProviderNo").Text = mstrNo
        Dim ctlRoles As Grid = Member(Of Grid)(Member(Of Control)(frmProvider, "Demographic"), "ctlGrid")
        ' The grid needs a row before its cells can be set.
        ctlRoles.RowCount = 1
        ctlRoles(0, 0) = "0000"
        ctlRoles(0, 1) = "PH1"
        With CType(frmProvider, _Interface.IRecord)
            Assert.True(.Compare() AndAlso .Save(), "the provider was not saved")
        End With
        ' Closed so the next Menu call returns the window it opens.
        frmProvider.Close()
    End Sub

    ''' <summary>A new patient (F, born 1970-03-04, a health number of version AB) rostered (FHN) to the working provider,
    ''' saved from the chart.</summary>
    Private Function RosteredPatient() As Form
        ' The working provider is set first, since the new patient is rostered to it.
        SetWorkingProvider(mfrmMain, mstrNo)
        ' Assigning to the function's name sets its result; inside the function that name then
        ' stands for this form.
        RosteredPatient = TypeNewPatient(mfrmMain, mstrName)
        Dim ctlDemographic As Object = Member(Of Object)(RosteredPatient, "Demographic")
        ' 1000000000 plus a number from 1 to 99999998 (Next excludes its upper bound) gives ten
        ' digits starting with 1, the form the bill check expects.
        Member(Of TextBox)(ctlDemographic, "txtHealthNo").Text = CStr(1000000000L + New Random().Next(1, 99999999))
        Member(Of TextBox)(ctlDemographic, "txtVersion").Text = "AB"
        ' Raised through OnClick, as a user's click would; the roster date must then default to
        ' today.
        Click(Member(Of CheckBox)(ctlDemographic, "chkFhn"))
        Assert.Equal(Today, Member(Of HeroControl.DatePicker)(ctlDemographic, "dtpRosterDate").Value)
        With CType(RosteredPatient, _Interface.IRecord)
            Assert.True(.Compare() AndAlso .Save(), "the patient was not saved")
        End With
    End Function

    <Fact>
    Public Sub RecallsOfTheRosteredPatientsAreGeneratedLetteredAndBilled()
        mfrmMain = ShowMainLicensed("mblnIsFhn", "mnuFileListRecall")
        ' The provider is saved before the patient, whose roster refers to its number.
        SaveProvider()
        RosteredPatient()
        ' Adds the recall code only when it is missing, so runs on one database do not duplicate
        ' it.
        RecallsAdminTests.Sql("herocms", "INSERT INTO code (code, codetable, description) SELECT 'PAP', 'RECALL', 'Pap smear' " & _
            "WHERE NOT EXISTS (SELECT 1 FROM code WHERE codetable = 'RECALL' AND code = 'PAP')")
        Dim frmRecalls As Form = Menu("mnuFileListRecall")
        ' Read afresh on each call because the list swaps its dataset when it reloads.
        Dim ReadRecalls = Function() Member(Of RecallsDataSet)(frmRecalls, "mobjDataSet")
        Dim Status = Sub(strStatus As String) Member(Of ComboBox)(frmRecalls, "cboStatus").Text = strStatus
        Dim cmdAutoGenerate As Button = Member(Of Button)(frmRecalls, "cmdAutoGenerate")
        ' Answers the code LookUp: finds PAP, waits for its rows, then OK.
        mobjAnswer = Function(frmF)
                         If Not TypeOf frmF Is LookUpCode Then Return False
                         Member(Of TextBox)(frmF, "txtCode").Text = "PAP"
                         Member(Of Button)(frmF, "cmdFind").PerformClick()
                         WaitFor(Function() Member(Of Grid)(frmF, "ctlGrid").RowCount > 0)
                         Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Return True
                     End Function
        ' The double click opens the code LookUp; an enabled Auto Generate then shows a type was
        ' chosen.
        Click(Member(Of TextBox)(frmRecalls, "txtType"), "OnDoubleClick")
        Assert.True(WaitFor(Function() cmdAutoGenerate.Enabled), "no recall type")

        ' the eligible patient (a woman of 56) gets a Pap recall due today, to be sent letter 1
        cmdAutoGenerate.PerformClick()
        ' Exactly one recall: this run's patient is the only one that qualifies.
        Assert.True(WaitFor(Function() ReadRecalls() IsNot Nothing AndAlso ReadRecalls().Recalls.Count = 1), "no recall was generated")
        Assert.Equal(mstrName, ReadRecalls().PatientNames(0).LastName)
        Assert.Equal(Today, ReadRecalls().Recalls(0).DueDate)
        ' Generated a second time on purpose; 233 finds still one recall, so none was doubled.
        cmdAutoGenerate.PerformClick()
        ' Sent recalls leave the to-do list, so the count drops to zero.
        Member(Of Button)(frmRecalls, "cmdLetter1Sent").PerformClick()
        Assert.True(WaitFor(Function() ReadRecalls() IsNot Nothing AndAlso ReadRecalls().Recalls.Count = 0), "letter 1 was not sent")
        ' The filter is set through the combo's text.
        Status("Letter1 Sent")
        Assert.True(WaitFor(Function() ReadRecalls() IsNot Nothing AndAlso ReadRecalls().Recalls.Count = 1), "generated twice or not sent")
        Assert.Equal(Today, ReadRecalls().Recalls(0).Letter1Date)

        ' the patient's answer (No response) typed in the chart's Recall tab: letter 2 is sent
        Dim Chart = Sub(intColumn As Integer, objValue As Object)
                        ' The find answer is set before the menu shows FindPatient.
                        FindBy(Of FindPatient)("txtLastName", mstrName)
                        Dim frmPatient As Form = Menu("mnuFileOpenPatient")
                        Dim ctlRecall As Grid = PatientsTests.Tab(frmPatient, "Recall")
                        ' The grid fills after the chart opens, so this waits for a row.
                        Assert.True(WaitFor(Function() ctlRecall.RowCount > 0), "the chart shows no recall")
                        ctlRecall.Item(0, intColumn) = objValue
                        With CType(frmPatient, _Interface.IRecord)
                            Assert.True(.Compare() AndAlso .Save(), "the chart was not saved")
                        End With
                        frmPatient.Close()
                    End Sub
        ' Column 6 gets "N", the No response of the comment above.
        Chart(6, "N")
        Status("Letter2 ToDo")
        ' Waits for both the button and the list, which reload apart.
        Assert.True(WaitFor(Function() Member(Of Button)(frmRecalls, "cmdLetter2Sent").Enabled AndAlso ReadRecalls() IsNot Nothing AndAlso _
            ReadRecalls().Recalls.Count = 1), "the response was not kept")
        Member(Of Button)(frmRecalls, "cmdLetter2Sent").PerformClick()
        Assert.True(WaitFor(Function() ReadRecalls() IsNot Nothing AndAlso ReadRecalls().Recalls.Count = 0), "letter 2 was not sent")
        Status("Letter2 Sent")
        Assert.True(WaitFor(Function() ReadRecalls() IsNot Nothing AndAlso ReadRecalls().Recalls.Count = 1), "letter 2 is not listed sent")
        ' done, as the chart's Recall tab records it: billed for the patient by the provider, then archived
        Chart(15, Today)
        ' the list, told of the save, reads its status again: the recall has left it
        Assert.True(WaitFor(Function() ReadRecalls() IsNot Nothing AndAlso ReadRecalls().Recalls.Count = 0), "the recall was not completed")
        ' The completed recall now shows as billable.
        Status("Billable")
        Assert.True(WaitFor(Function() Member(Of Button)(frmRecalls, "cmdAutoBill").Enabled AndAlso ReadRecalls() IsNot Nothing AndAlso _
            ReadRecalls().Recalls.Count = 1), "the recall is not billable")
        ' Auto Bill makes the invoice and takes the recall off the billable list.
        Member(Of Button)(frmRecalls, "cmdAutoBill").PerformClick()
        Assert.True(WaitFor(Function() ReadRecalls() IsNot Nothing AndAlso ReadRecalls().Recalls.Count = 0), "the recall was not billed")
        ' One invoice, found by the patient's last name and the provider's number.
        Assert.Equal(1L, RecallsAdminTests.Sql("herocms", "SELECT count(*) FROM invoice i JOIN patientname n ON n.invoiceid = i.invoiceid " & _
            "JOIN role r ON r.invoiceid = i.invoiceid JOIN roleid d ON d.roleid = r.roleid WHERE n.lastname = @p0 AND d.identifier = @p1", mstrName, mstrNo))
        Status("Archive")
        Assert.True(WaitFor(Function() ReadRecalls() IsNot Nothing AndAlso ReadRecalls().Recalls.Count = 1), "the billed recall is not archived")
        ' the bill, found by its number, opens for the user to fill in
        Dim strInvoiceNo As String = CStr(RecallsAdminTests.Sql("herocms", "SELECT n.siteinvoiceno FROM invoiceno n JOIN role r ON r.invoiceid = n.invoiceid " & _
            "JOIN roleid d ON d.roleid = r.roleid WHERE d.identifier = @p0", mstrNo))
        ' The find answer is set before the menu opens FindBill; the menu item is clicked directly
        ' because the Bill is taken from the MDI children next.
        FindBy(Of FindBill)("txtInvoiceNo", strInvoiceNo)
        Member(Of MenuItem)(mfrmMain, "mnuFileOpenBill").PerformClick()
        Dim ctlInvoice As Object = Member(Of Object)(mfrmMain.MdiChildren.OfType(Of Bill).Single, "Invoice")
        Assert.Equal(strInvoiceNo, Member(Of Label)(ctlInvoice, "lblInvoiceNo").Text)
        ' with its patient's name, birth date, health number and version; closed unedited it asks nothing
        Assert.Matches("^" & mstrName & ", Ann - .*1970.* - 1\d{9}$", Member(Of Label)(ctlInvoice, "lblPatient").Text)
        Assert.Equal("AB", Member(Of TextBox)(ctlInvoice, "txtVersion").Text)
        ' and its provider by name and number with the group
        Assert.StartsWith("Doctor" & mstrNo & ", Dr - " & mstrNo & ".0000", Member(Of Label)(ctlInvoice, "lblProvider").Text)
        ' Closed without edits, so no question about saving should arise.
        mfrmMain.MdiChildren.OfType(Of Bill).Single.Close()
        ' Every message gathered while answering dialogs must be a warning; any other fails.
        Assert.Empty(mobjAnswers.Messages.Where(Function(strMessage) Not strMessage.Contains("WARNING")))
        ' the bill is the site's, as the FMS takes it after File›Transmit
        Assert.Equal(1L, RecallsAdminTests.Sql("herocms", "SELECT count(*) FROM site s JOIN invoiceno n ON n.invoicenoid = s.invoicenoid " & _
            "WHERE n.siteinvoiceno = @p0 AND s.universe = 'SITENO'", strInvoiceNo))
    End Sub

    <Fact>
    Public Sub QueryFromFindReportPicksTheProvidersPatientsByNameAndAddsTheirFields()
        ' The query licence alone; its menu commands come from the provider window below.
        mfrmMain = ShowMainLicensed("mblnIsQuery")
        SaveProvider()
        ' The provider just saved is opened through FindProvider by its number.
        FindBy(Of FindProvider)("txtProviderNo", mstrNo)
        Dim frmProvider As Form = Menu("mnuFileOpenSetupProvider")
        Assert.IsType(Of Provider)(frmProvider)
        ' The chart opened here becomes the active child, which is why 322 brings the provider
        ' back.
        RosteredPatient()

        ' File›Print Preview of the provider with its Query layout, the query's name condition and field added
        Dim blnAsked As Boolean, intFields As Integer = -1, frmFindReport As Form = Nothing
        ' Answers FindReport once, then the Query it opens; any other form gets False.
        mobjAnswer = Function(frmF)
                         If TypeOf frmF Is FindReport And Not blnAsked Then
                             ' the provider's layouts, once found: the Query layout's row chosen, its query, then OK
                             Dim objLayouts As ReportsDataSet = Member(Of ReportsDataSet)(frmF, "mobjDataSet")
                             ' Declines until the layouts have loaded, at least two are listed and
                             ' the list's timer has stopped.
                             If objLayouts Is Nothing OrElse objLayouts.Reports.Count < 2 OrElse Member(Of Timer)(frmF, "objTimer").Enabled Then Return False
                             blnAsked = True
                             frmFindReport = frmF
                             ' BeginInvoke defers the row choice and the click until this callback
                             ' has returned.
                             frmF.BeginInvoke(New Action(Sub()
                                                             Dim ctlGrid As Grid = Member(Of Grid)(frmF, "ctlGrid")
                                                             ' RowOrg maps a shown row to its dataset index;
                                                             ' First throws if no layout is coded Query.
                                                             ctlGrid.Row = Enumerable.Range(0, ctlGrid.RowCount).First(Function(intRow) objLayouts.Reports(ctlGrid.RowOrg(intRow)).Code = "Query")
                                                             ' Query if enabled, else Cancel, so the dialog
                                                             ' closes and 325 fails instead of hanging.
                                                             Member(Of Button)(frmF, If(Member(Of Button)(frmF, "cmdQuery").Enabled, "cmdQuery", "cmdCancel")).PerformClick()
                                                         End Sub))
                         ElseIf TypeOf frmF Is Query Then
                             QueryByName(frmF)
                             Member(Of Button)(frmF, "cmdAdd").PerformClick()
                             ' Counted after Add and before OK closes the dialog.
                             intFields = Member(Of ListBox)(frmF, "lstFields").Items.Count
                             Member(Of Button)(frmF, "cmdOK").PerformClick()
                             ' The delegate is bound to the FindReport's OK button now and clicked
                             ' once the Query dialog has closed.
                             frmFindReport.BeginInvoke(New Action(AddressOf Member(Of Button)(frmFindReport, "cmdOK").PerformClick))
                         Else
                             Return False
                         End If
                         Return True
                     End Function
        ' Print Preview works on the active child, so this waits for the provider to be active.
        frmProvider.Activate()
        WaitFor(Function() mfrmMain.ActiveMdiChild Is frmProvider)
        Menu("mnuFilePrintPreview")
        ' Still -1 if the Query dialog was never answered; 1 means one field was added.
        Assert.Equal(1, intFields)
        ' the pages the preview shows, as text
        Dim strPathNFile As String = IO.Path.Combine(IO.Path.GetTempPath(), mstrName & ".preview")
        ' The viewer's document is written as text to a temporary file named after this run.
        Call New DataDynamics.ActiveReports.Export.Text.TextExport().Export(DialogAnswers.Find(Of DataDynamics.ActiveReports.Viewer.Viewer)( _
            mfrmMain.MdiChildren.OfType(Of PrintPreview).Single, "objViewer").Document, strPathNFile)
        ' The preview's pages hold the rostered patient, found by the name condition.
        Assert.Contains(mstrName, IO.File.ReadAllText(strPathNFile))
        IO.File.Delete(strPathNFile)
    End Sub

    <Fact>
    Public Sub CmsExportWritesAFolderForEachRosteredPatientTheQueryFinds()
        ' The export licence with the DataPort command.
        mfrmMain = ShowMainLicensed("mblnIsCms", "mnuFileDataPort")
        RosteredPatient()
        ' A temporary folder named after the run receives the export.
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), mstrName)
        IO.Directory.CreateDirectory(strFolder)
        ' The Query gets the name condition; any other form counts only if its private owner field
        ' holds a FolderBrowserDialog.
        mobjAnswer = Function(frmF)
                         If TypeOf frmF Is Query Then
                             QueryByName(frmF)
                             Member(Of Button)(frmF, "cmdOK").PerformClick()
                         Else
                             ' the folder chosen in the folder dialog (its CommonDialog), then OK
                             Dim objOwner As Object = frmF.GetType.GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frmF)
                             If Not TypeOf objOwner Is FolderBrowserDialog Then Return False
                             CType(objOwner, FolderBrowserDialog).SelectedPath = strFolder
                             ' Lets the dialog take the new path before OK is clicked.
                             Application.DoEvents()
                             ' The button is found by its text, with any & mnemonic removed.
                             DialogAnswers.Descendants(frmF).OfType(Of Button).First(Function(btnOK) btnOK.Text.Replace("&", "") = "OK").PerformClick()
                         End If
                         Return True
                     End Function
        Menu("mnuFileDataPortExport")
        ' Export writes in the background, so this waits for a folder to appear.
        Assert.True(WaitFor(Function() IO.Directory.GetDirectories(strFolder).Length > 0), "nothing was exported")
        ' the patient's folder: its chart as PDF and as XML
        Dim strPatient As String = Assert.Single(IO.Directory.GetDirectories(strFolder))
        ' On failure the message lists the dialog messages gathered so far.
        Assert.True(WaitFor(Function() IO.File.Exists(IO.Path.Combine(strPatient, "Cds.Pdf"))), String.Join(" | ", mobjAnswers.Messages))
        Assert.Contains(mstrName, IO.File.ReadAllText(IO.Path.Combine(strPatient, "Cds.Xml")))
        ' The whole folder is removed, files included.
        IO.Directory.Delete(strFolder, True)
    End Sub
End Class

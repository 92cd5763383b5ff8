''' <summary>
''' Edits the first configuration record through a dialog. Loading reads the config data set through
''' Utility.ReadExecute and fills four numeric text boxes and a set of checkboxes from its rows. OK
''' copies the controls back into row 0 and writes the set through Utility.WriteExecute. mobjDataSet
''' is shared between the two handlers, so Load must run before OK. Each checkbox shows the inverse
''' of a stored "No..." flag.
''' </summary>
Public Class Misc : Inherits System.Windows.Forms.Form
    Private mobjDataSet As HeroClass.ConfigDataSet

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim objCT As HeroClass.ConfigDataSet.Config

        ' With no config row there is nothing to update, so OK silently saves nothing.
        If mobjDataSet.Configs.Count = 0 Then
            Exit Sub
        Else
            objCT = mobjDataSet.Configs.Item(0)
        End If
        ' Prefixing "0" lets an empty box convert to 0 instead of failing: "" becomes "0" (0), and
        ' "15" becomes "015" (15).
        objCT.ObecWindow = CInt("0" + txtObecWindow.Text)
        objCT.Letter1Wait = CInt("0" + txtLetter1Wait.Text)
        objCT.Letter2Wait = CInt("0" + txtLetter2Wait.Text)
        objCT.IgnoreBillableWait = CInt("0" + txtIgnoreBillableWait.Text)
        ' The stored fields are negative flags, so a checked box is saved as False.
        objCT.NoRasDisconnect = Not chkRasDisconnect.Checked
        objCT.NoAutoIncChartNo = Not chkAutoIncChartNo.Checked
        objCT.NoAuditRead = Not chkAuditAccess.Checked
        objCT.NoAuditDomain = Not chkAuditDomain.Checked
        objCT.NoAuditProvider = Not chkAuditProvider.Checked
        objCT.NoAuditPatient = Not chkAuditPatient.Checked
        objCT.NoAuditInvoice = Not chkAuditInvoice.Checked
        objCT.NoAuditRx = Not chkAuditRx.Checked
        objCT.NoAuditLab = Not chkAuditLab.Checked
        objCT.NoAuditReferral = Not chkAuditReferral.Checked
        objCT.NoAuditEncounter = Not chkAuditEncounter.Checked
        objCT.NoAuditAttachment = Not chkAuditAttachment.Checked
        objCT.NoAuditAppointment = Not chkAuditAppointment.Checked
        objCT.NoAuditTask = Not chkAuditTask.Checked
        Utility.WriteExecute(32, mobjDataSet, Me, Nothing, CType(mobjDataSet, DataSet), False, Nothing, 0, False, 0, Nothing, False)
    End Sub
    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles txtObecWindow.KeyPress, txtLetter2Wait.KeyPress, txtLetter1Wait.KeyPress, _
            txtIgnoreBillableWait.KeyPress
        ' And binds tighter than Or, so only digits and backspace (Chr(8)) get through. For
        ' example, "a" is above "9" and is blocked, "-" is below "0" and not backspace so it is
        ' blocked, and backspace is let through.
        e.Handled = Not (e.KeyChar = Chr(8)) And e.KeyChar < "0" Or e.KeyChar > "9"
    End Sub
    Private Sub Misc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objCT As HeroClass.ConfigDataSet.Config
        Dim objDataSet As New HeroClass.ConfigDataSet

        ' A placeholder row is added with constraints off, and the data set that ReadExecute
        ' returns replaces it.
        objDataSet.EnforceConstraints = False

        objCT = objDataSet.Configs.NewConfig
        objDataSet.Configs.AddConfig(objCT)

        mobjDataSet = Utility.ReadExecute(False, 32, objDataSet, 32, 19, Text, "")

        For Each objCT In mobjDataSet.Configs
            ' OK is enabled only when at least one row comes back. With several rows, the controls
            ' end up showing the last one.
            cmdOK.Enabled = True
            txtObecWindow.Text = CStr(objCT.ObecWindow)
            txtLetter1Wait.Text = CStr(objCT.Letter1Wait)
            txtLetter2Wait.Text = CStr(objCT.Letter2Wait)
            txtIgnoreBillableWait.Text = CStr(objCT.IgnoreBillableWait)
            chkRasDisconnect.Checked = Not objCT.NoRasDisconnect
            chkAutoIncChartNo.Checked = Not objCT.NoAutoIncChartNo
            chkAuditAccess.Checked = Not objCT.NoAuditRead
            chkAuditDomain.Checked = Not objCT.NoAuditDomain
            chkAuditProvider.Checked = Not objCT.NoAuditProvider
            chkAuditPatient.Checked = Not objCT.NoAuditPatient
            chkAuditInvoice.Checked = Not objCT.NoAuditInvoice
            chkAuditRx.Checked = Not objCT.NoAuditRx
            chkAuditLab.Checked = Not objCT.NoAuditLab
            chkAuditReferral.Checked = Not objCT.NoAuditReferral
            chkAuditEncounter.Checked = Not objCT.NoAuditEncounter
            chkAuditAttachment.Checked = Not objCT.NoAuditAttachment
            chkAuditAppointment.Checked = Not objCT.NoAuditAppointment
            chkAuditTask.Checked = Not objCT.NoAuditTask
        Next
    End Sub
End Class

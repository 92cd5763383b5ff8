' Dialog that registers one membership record. The caller sets the user name and e-mail through
' the write-only properties before showing the form. On load, a random lowercase password is
' offered. OK validates the input, builds a one-row dataset with the encrypted password and hands
' it to Utility.WriteExecute, then closes.
Option Strict Off
Option Explicit On

Imports HeroClass

Public Class Membership

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' the caption that the text brings takes no room from the controls
        ClientSize = ClientSize

    End Sub

#Region " Windows Event Procedures "

    Public WriteOnly Property UserName() As String
        Set(ByVal value As String)
            mstrUserName = value
        End Set
    End Property

    Public WriteOnly Property EMail() As String
        Set(ByVal value As String)
            mstrEMail = value
        End Set
    End Property

    Private Sub Membership_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Gives an 8-character suggestion with no minimum of non-alphanumeric characters,
        ' lowercased, which the user may overwrite.
        Me.txtPassword.Text = LCase(System.Web.Security.Membership.GeneratePassword(8, 0))

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' A password such as "abc" (length 3) only warns and leaves the form open for another try.
        If Len(Me.txtPassword.Text) < 4 Then
            MsgBox("Password must be at least 4 characters long.  Please try again.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        ElseIf Len(mstrUserName) = 0 Then
            ' A blank or unset user name cannot be fixed here, so the form closes without saving.
            MsgBox("Patient's Health # must not be blank.  Please try again.", MsgBoxStyle.Exclamation, Me.Text)
            Me.Close()
            Exit Sub
        End If

        Dim objData As New MembershipDataSet
        ' Constraints are off so the row can be added before its fields are filled.
        objData.EnforceConstraints = False

        Dim objMembership As MembershipDataSet.Membership = objData.Memberships.NewMembership
        objData.Memberships.AddMembership(objMembership)
        objMembership.UserName = mstrUserName
        objMembership.Password = Proxy.Encrypt(Me.txtPassword.Text, False)
        objMembership.EMail = mstrEMail

        WaitCursor(True)

        ' The copy keeps the rows as built, before the first call can touch objData; the second
        ' call runs only if the first returns True.
        Dim dsTemp As System.Data.DataSet = objData.Copy()
        If Utility.WriteExecute(10010, objData, Me, Nothing, objData, False, Nothing, 0, False, 0, Nothing, False) Then
            Utility.WriteExecute(10010, dsTemp, Me, Nothing, dsTemp, False, Nothing, 0, False, 0, Nothing, False)
        End If

        WaitCursor(False)

        Me.Close()

    End Sub

#End Region

#Region " Local Variable "
    Private mstrUserName As String
    Private mstrEMail As String

#End Region

End Class

Imports HeroClass

''' <summary>
''' Lists the domains (code table DOMAIN) that saved records are stamped with, and adds new ones.
''' </summary>
Public Class Domain

    ''' <summary>
    ''' Fills the list by sending a one-row query dataset whose code and description are the
    ''' wildcard, then adding each returned row as "code - description".
    ''' </summary>
    Private Sub Domain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim objDataSet As New CodeDataSet
        Dim objCode As CodeDataSet.Code

        ' "%" reads every code of the table.
        objDataSet.EnforceConstraints = False
        objCode = objDataSet.Codes.NewCode
        ' The row is added before its columns are filled, which works only because constraints
        ' were turned off just before.
        objDataSet.Codes.AddCode(objCode)
        objCode.Code = "%"
        objCode.Description = "%"
        objCode.CodeTable = "DOMAIN"
        ' The returned dataset replaces the query dataset, so the loop below walks only the rows
        ' that were read.
        objDataSet = Utility.ReadExecute(False, 10, objDataSet, 10, 19, Text, "")
        For Each objCode In objDataSet.Codes
            lstDomain.Items.Add(objCode.Code & " - " & objCode.Description)
        Next
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        Dim objLoadDataSet As New CodeDataSet
        Dim objDataSet As DataSet = New CodeDataSet
        Dim objCode As CodeDataSet.Code

        ' A blank or whitespace-only code adds nothing.
        If Len(Trim(txtCode.Text)) = 0 Then Exit Sub
        objLoadDataSet.EnforceConstraints = False
        objCode = objLoadDataSet.Codes.NewCode
        objLoadDataSet.Codes.AddCode(objCode)
        objCode.Code = Trim(txtCode.Text)
        objCode.Description = Trim(txtDescription.Text)
        objCode.CodeTable = "DOMAIN"
        ' The list and text boxes change only when the write returns True, so a failed save keeps
        ' the typed values for another try.
        If Utility.WriteExecute(10, objLoadDataSet, Me, Nothing, objDataSet, False) Then
            lstDomain.Items.Add(objCode.Code & " - " & objCode.Description)
            txtCode.Text = ""
            txtDescription.Text = ""
        End If
    End Sub

End Class

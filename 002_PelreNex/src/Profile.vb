Imports HeroClass

''' <summary>
''' The patient's CPP tab (cumulative patient profile): problems, medications, allergies, risks,
''' alerts and family history side by side. The six views sit directly on this control, which is
''' how each of them knows it is shown in the profile; each one keeps its tab twin in step through
''' IProfile.
''' </summary>
Public Class Profile
    Implements _Interface.IData, _Interface.IProfile

    Private ReadOnly Property Views() As Control()
        Get
            Return New Control() {Problem, Rx, Allergy, Risk, Alert, Family}
        End Get
    End Property

    Public Sub Activate()
        Problem.Activate()
        Rx.Activate()
        Allergy.Activate()
        Risk.Activate()
        Alert.Activate()
        Family.Activate()
    End Sub

    ''' <summary>
    ''' Two columns of three views, each a third of the height.
    ''' </summary>
    Private Sub Profile_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Dim intWidth As Integer = ClientSize.Width \ 2
        Dim intHeight As Integer = ClientSize.Height \ 3

        For intIndex As Integer = 0 To Views.Length - 1
            Views(intIndex).SetBounds((intIndex \ 3) * intWidth, (intIndex Mod 3) * intHeight, intWidth, intHeight)
        Next
    End Sub

    Private Property IData_DataSet() As DataSet Implements _Interface.IData.DataSet
        Get
        End Get
        Set(ByVal Value As DataSet)
            For Each objView As Control In Views
                CType(objView, _Interface.IData).DataSet = Value
            Next
        End Set
    End Property

    Private Sub IData_Clear() Implements _Interface.IData.Clear
        For Each objView As Control In Views
            CType(objView, _Interface.IData).Clear()
        Next
    End Sub

    Private Sub IData_LoadDataSet(ByVal objDataSet As DataSet) Implements _Interface.IData.LoadDataSet
        For Each objView As Control In Views
            CType(objView, _Interface.IData).LoadDataSet(objDataSet)
        Next
    End Sub

    ''' <summary>
    ''' The view indices are the patient's (Patient.IProfile.Profile).
    ''' </summary>
    Private ReadOnly Property IProfile_Profile(ByVal intViewIndex As Integer) As _Interface.IProfile Implements _Interface.IProfile.Profile
        Get
            Select Case intViewIndex
                Case 6
                    Return Problem
                Case 7
                    Return Rx
                Case 11
                    Return Allergy
                Case 12
                    Return Risk
                Case 13
                    Return Alert
                Case 14
                    Return Family
            End Select
        End Get
    End Property

    Private Sub IProfile_LoadDataSet(ByVal objDataSet As DataSet, ByVal blnClear As Boolean) Implements _Interface.IProfile.LoadDataSet
        For Each objView As Control In Views
            CType(objView, _Interface.IProfile).LoadDataSet(objDataSet, blnClear)
        Next
    End Sub

End Class

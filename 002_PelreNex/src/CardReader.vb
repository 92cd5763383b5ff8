' Collects card-swipe keystrokes one at a time, parses the buffered track into health number,
' names, sex, birth date, expiry date and version, then looks the patient up and shows them in a
' Patient form. The caller starts with BegRead and passes each keystroke to Character. An Enter or
' a successful Parse ends the read, stamps the end time and calls Signal. Signal runs Read to fill
' mobjDataSet from the lookup, then either LoadNew builds a new patient from the swipe or Update
' writes changed fields back. For CardReadGobbleTime milliseconds after a read ends, InGobble
' makes Character swallow further keystrokes.
Option Strict Off
Option Explicit On 

Imports HeroClass._Interface
Imports HeroClass
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class CardReader
	
	Private mobjDataSet As CdsDataSet
	
	Private mobjParent As Form
	
	''' <summary>
	''' Together with the gobble window, this flag drives InRead.
	''' </summary>
	Private mblnInRead As Boolean
	''' <summary>
	''' Raw track characters gathered since BegRead; Parse reads fixed positions from it.
	''' </summary>
	Private mstrData As String
	
	Private mstrLastName As String
	Private mstrFirstName As String
	Private mstrMiddleName As String
    Private mstrHealthNo As String
	Private mstrVersion As String
	Private mstrSex As String
	Private mdtmBirthDate As Date
	Private mdtmExpiryDate As Date
	
	''' <summary>
	''' Holds #12/30/1899# as the marker for "no read has ended", which InGobble tests before
	''' measuring elapsed time.
	''' </summary>
	Private mdtmEndReadTime As Date
	
	Public Sub New(ByVal objParent As Form)
		
		MyBase.New()
		
		mobjParent = objParent
		mdtmEndReadTime = #12/30/1899#
		
	End Sub
	
	Public ReadOnly Property InRead() As Boolean
		Get
			' Stays True through the gobble window after a read, so trailing swipe characters are
			' still claimed.
			InRead = mblnInRead Or InGobble
		End Get
	End Property
	
	''' <summary>
	''' Returns True for every character except a "%" arriving on an empty buffer, which ends the
	''' read and returns False.
	''' </summary>
	Public Function Character(ByVal strCharacter As String) As Boolean
		
        '   Return value for gated characters
        Character = True
        If Not InGobble Then
            ' VB's Or does not short-circuit, so Parse runs on every keystroke against the buffer
            ' so far, refreshing the parsed fields even when Enter ends the read.
            If (strCharacter = vbCr And Len(mstrData) <> 0) Or Parse() Then
                mdtmEndReadTime = Now
                EndRead()
                Signal()
            ElseIf strCharacter = "%" And Len(mstrData) = 0 Then
                EndRead()
                Character = False
            Else
                ' The first character of a swipe enables the reader text box; EndRead disables it
                ' again.
                If Len(mstrData) = 0 Then HeroApplication.EnableCardReaderTextBox(True)
                mstrData = mstrData & strCharacter
                ' The buffer must match the same-length start of "B610054": after "B6" it compares
                ' with "B6", and from seven characters on, the buffer must begin with the whole
                ' literal. Any mismatch ends the read.
                If InStr(1, mstrData, Mid("B610054", 1, Len(mstrData))) <> 1 Then EndRead()
            End If
        End If
		
	End Function
	
	Public Sub BegRead()
		
		mblnInRead = True
		mdtmEndReadTime = #12/30/1899#
		mstrData = vbNullString
		
	End Sub
	
	Private Sub EndRead()
		
        HeroApplication.EnableCardReaderTextBox(False)
        mblnInRead = False
		
	End Sub
	
	Private ReadOnly Property InGobble() As Boolean
		Get
			If mdtmEndReadTime <> #12/30/1899# Then
				With Now.Subtract(mdtmEndReadTime)
					' Sums only the minute, second and millisecond parts of the elapsed time, so 2
					' s 150 ms gives 2150, which is compared with CardReadGobbleTime.
					InGobble = (.Milliseconds + 1000 * .Seconds + 60000 * .Minutes) < CardReadGobbleTime
				End With
			Else
				InGobble = False
			End If
			
			' Once the window has passed, the marker is reset so later checks return False without
			' computing the time.
			If Not InGobble Then
				mdtmEndReadTime = #12/30/1899#
			End If
		End Get
	End Property
	
	Private ReadOnly Property RegistryKeyDefault() As RegistryKey
		Get
			' CreateSubKey opens the per-user defaults key, creating it if absent, so LoadNew's
			' reads always get a key.
			RegistryKeyDefault = Registry.CurrentUser.CreateSubKey("Software\Soldevo\HEROCMS\Default\" & Proxy.User & "\Patient")
		End Get
	End Property
	
	Private ReadOnly Property RegistryKeyLocalMachine() As RegistryKey
		Get
			RegistryKeyLocalMachine = Registry.LocalMachine.OpenSubKey("Software\Soldevo\HEROCMS\")
		End Get
	End Property
	
	''' <summary>
	''' Builds a new patient only when the lookup returned no patients, and returns True only then;
	''' Signal takes False as "existing patient, update it".
	''' </summary>
	Private Function LoadNew() As Boolean
		
		Dim objPatient As CdsDataSet.Patient
		Dim objName As CdsDataSet.Name
		Dim objNameType As CdsDataSet.NameType
		Dim objPatientID As CdsDataSet.PatientID
		Dim objPatientIDType As CdsDataSet.PatientIDType
		Dim objPatientAssignor As CdsDataSet.PatientAssignor
		Dim objAddress As CdsDataSet.Address
		Dim objAddressType As CdsDataSet.AddressType
		Dim objPhoneNo As CdsDataSet.PhoneNo
		Dim objPhoneNoType As CdsDataSet.PhoneNoType
		Dim objProcess As DataProcess
		
		Dim strAreaCode As String
		Dim strPhoneNo As String
		Dim strCity As String
		Dim strPostal As String
		
		If mobjDataSet.Patients.Count = 0 Then
			
			objPatient = mobjDataSet.Patients.NewPatient
			mobjDataSet.Patients.AddPatient(objPatient)
			objPatient.BirthDate = mdtmBirthDate
			objPatient.Sex = mstrSex
			
			objName = mobjDataSet.Names.NewName
			objName.SetParentRow(objPatient)
			mobjDataSet.Names.AddName(objName)
			objName.LastName = mstrLastName
			objName.FirstName = mstrFirstName
			objName.MiddleName = mstrMiddleName
			
			objNameType = mobjDataSet.NameTypes.NewNameType
			objNameType.SetParentRow(objName)
			mobjDataSet.NameTypes.AddNameType(objNameType)
			' The swiped name is stored as the Legal name, and the health number as a HealthNo
			' identifier assigned by "ON".
			objNameType.Code = "Legal"
			
			objPatientID = mobjDataSet.PatientIDs.NewPatientID
			objPatientID.SetParentRow(objPatient)
			mobjDataSet.PatientIDs.AddPatientID(objPatientID)
			objPatientID.Identifier = mstrHealthNo
			objPatientID.Version = mstrVersion
			objPatientID.EndDate = mdtmExpiryDate
			
			objPatientAssignor = mobjDataSet.PatientAssignors.NewPatientAssignor
			objPatientAssignor.SetParentRow(objPatientID)
			mobjDataSet.PatientAssignors.AddPatientAssignor(objPatientAssignor)
			objPatientAssignor._NameSpace = "ON"
			
			objPatientIDType = mobjDataSet.PatientIDTypes.NewPatientIDType
			objPatientIDType.SetParentRow(objPatientID)
			mobjDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
			objPatientIDType.Code = "HealthNo"
			
			Using objKey As RegistryKey = RegistryKeyDefault
				strCity = CStr(objKey.GetValue("txtCity"))
				strPostal = CStr(objKey.GetValue("txtPostal"))
			End Using
			' An address row is added only when at least one per-user default (city or postal
			' code) is set.
			If Len(strCity) <> 0 Or Len(strPostal) <> 0 Then
				objAddress = mobjDataSet.Addresses.NewAddress
				objAddress.SetParentRow(objPatient)
				mobjDataSet.Addresses.AddAddress(objAddress)
				objAddress.City = strCity
				objAddress.Postal = strPostal
				
				objAddressType = mobjDataSet.AddressTypes.NewAddressType
				objAddressType.SetParentRow(objAddress)
				mobjDataSet.AddressTypes.AddAddressType(objAddressType)
				objAddressType.Code = "Primary"
				objAddressType.CodeTable = "ADDRESSTYPE"
			End If
			
			Using objKey As RegistryKey = RegistryKeyDefault
				strAreaCode = CStr(objKey.GetValue("txtArea1"))
				strPhoneNo = CStr(objKey.GetValue("txtPrefix1"))
			End Using
			If Len(strAreaCode) <> 0 Or Len(strPhoneNo) <> 0 Then
				objPhoneNo = mobjDataSet.PhoneNos.NewPhoneNo
				objPhoneNo.SetParentRow(objPatient)
				mobjDataSet.PhoneNos.AddPhoneNo(objPhoneNo)
				objPhoneNo.SequenceNo = 1
				objPhoneNo.AreaCode = CInt("0" & strAreaCode)
				' The prefix fills the upper digits and the last four are zero, so 555 gives
				' 5550000. The leading 0 turns an empty area code or prefix into 0.
				objPhoneNo.PhoneNo = CInt("0" & strPhoneNo) * 10000
				
				objPhoneNoType = mobjDataSet.PhoneNoTypes.NewPhoneNoType
				objPhoneNoType.SetParentRow(objPhoneNo)
				mobjDataSet.PhoneNoTypes.AddPhoneNoType(objPhoneNoType)
				objPhoneNoType.Code = "Primary"
				objPhoneNoType.CodeTable = "PHONENOTYPE"
			End If
			
			objProcess = New DataProcess
			' The assembled dataset goes to DataProcess.UnClean before LoadNew reports a new
			' patient.
			Call objProcess.UnClean(mobjDataSet, False)
			
			LoadNew = True
		End If
		
	End Function
	
	''' <summary>
	''' Lower-cases the text, then capitals its first letter: "SMITH" gives "Smith", and "" stays
	''' "".
	''' </summary>
	Private Function NameFormat(ByVal strData As String) As String
		
		strData = LCase(strData)
		strData = UCase(Mid(strData, 1, 1)) & Mid(strData, 2)
		NameFormat = strData
		
	End Function
	
	''' <summary>
	''' Track layout: health number at 8–17, then "LAST/FIRST MIDDLE" from 19 up to the caret. After
	''' the caret come the YYMM expiry, sex, YYYYMMDD birth date and version. Any exception leaves
	''' the result False; for example, with no caret the length turns negative and Mid throws.
	''' </summary>
	Private Function Parse() As Boolean
		
		Dim strName As String
		Dim intPosition As Integer
		
		Try
			
			mstrHealthNo = Mid(mstrData, 8, 10)
			
			intPosition = InStr(19, mstrData, "^")
			strName = Mid(mstrData, 19, intPosition - 19)
            
			mstrLastName = Mid(strName, 1, InStr(strName, "/") - 1)
			mstrFirstName = Mid(strName, Len(mstrLastName) + 2)
			' "JOHN PAUL" splits into first "JOHN" and middle "PAUL"; a space in the first
			' position is not taken as a split.
			If InStr(mstrFirstName, " ") > 1 Then
				mstrMiddleName = Mid(mstrFirstName, InStr(mstrFirstName, " ") + 1)
				mstrFirstName = Mid(mstrFirstName, 1, InStr(mstrFirstName, " ") - 1)
			Else
				mstrMiddleName = ""
			End If
			mstrLastName = NameFormat(mstrLastName)
			mstrFirstName = NameFormat(mstrFirstName)
			mstrMiddleName = NameFormat(mstrMiddleName)
			
			' With the caret at 40: expiry is read from 41–44, sex from 48, birth date from 49–56
			' and version from 57–58.
			mdtmExpiryDate = YYMMToDate(Mid(mstrData, intPosition + 1, 4))
			
			' "1" gives "M"; any other character gives "F".
			mstrSex = IIf(Mid(mstrData, intPosition + 8, 1) = "1", "M", "F")
			
			mdtmBirthDate = YYYYMMDDToDate(Mid(mstrData, intPosition + 9, 8))
			mstrVersion = Mid(mstrData, intPosition + 17, 2)
			' The version's two characters end the track, so with the caret at 40 this needs at
			' least 58 characters.
			Parse = Len(mstrData) >= intPosition + 17 + 1
			
		Catch
			
		End Try
		
	End Function
	
	''' <summary>
	''' Looks up the swiped health number and replaces mobjDataSet with the result. With no health
	''' number, mobjDataSet stays an empty dataset, so LoadNew will see zero patients.
	''' </summary>
	Private Sub Read()
		
		Dim objPatientsDataSet As PatientsDataSet
		Dim objPatient As PatientsDataSet.Patient
		Dim objPatientID As PatientsDataSet.PatientID
		Dim objPatientIDType As PatientsDataSet.PatientIDType
		Dim objPatientIDSite As PatientsDataSet.PatientIDSite
		Dim objPatientIDAssignor As PatientsDataSet.PatientIDAssignor
		
		mobjDataSet = New CdsDataSet
		mobjDataSet.EnforceConstraints = False
		
		If Len(mstrHealthNo) Then
			Call HeroApplication.WaitCursor(True)
			
			objPatientsDataSet = New PatientsDataSet
			' With constraints off, partial query rows can be added without constraint checks.
			objPatientsDataSet.EnforceConstraints = False
			
			objPatient = objPatientsDataSet.Patients.NewPatient
			objPatientsDataSet.Patients.AddPatient(objPatient)
			
			objPatientID = objPatientsDataSet.PatientIDs.NewPatientID
			objPatientID.SetParentRow(objPatient)
			objPatientsDataSet.PatientIDs.AddPatientID(objPatientID)
			objPatientID.Identifier = mstrHealthNo
			
			objPatientIDType = objPatientsDataSet.PatientIDTypes.NewPatientIDType
			objPatientIDType.SetParentRow(objPatientID)
			objPatientsDataSet.PatientIDTypes.AddPatientIDType(objPatientIDType)
			objPatientIDType.Code = "HealthNo"
			
			objPatientIDSite = objPatientsDataSet.PatientIDSites.NewPatientIDSite
			objPatientIDSite.SetParentRow(objPatientID)
			objPatientsDataSet.PatientIDSites.AddPatientIDSite(objPatientIDSite)
			' The site namespace comes from SiteNo under the machine-wide key.
			Using objKey As RegistryKey = RegistryKeyLocalMachine
				objPatientIDSite._NameSpace = CStr(objKey.GetValue("SiteNo"))
			End Using
			
			objPatientIDAssignor = objPatientsDataSet.PatientIDAssignors.NewPatientIDAssignor
			objPatientIDAssignor.SetParentRow(objPatientID)
			objPatientsDataSet.PatientIDAssignors.AddPatientIDAssignor(objPatientIDAssignor)
			objPatientIDAssignor._NameSpace = "ON"
			
			' The returned dataset is what LoadNew and Update work on.
			mobjDataSet = CType(Utility.ReadExecute(False, 1001, objPatientsDataSet, 14, 19, mobjParent.Text, ""), CdsDataSet)
			
			Call HeroApplication.WaitCursor(False)
		End If
		
	End Sub
	
	Private Sub Signal()
		
		Dim blnNew As Boolean
		Dim objPatient As Patient
		Dim objDataSet As CdsDataSet
		Dim objPatientsDataSet As PatientsDataSet
		Dim blnHealthNo As Boolean
		Dim objPatientIDType As PatientsDataSet.PatientIDType
		
		' Parsed again because a read can end on Enter before Parse has succeeded. A track that
		' still does not parse opens nothing, as its fields may be left from an earlier swipe.
		If Not Parse() Then Exit Sub
		Call Read()
		
		blnNew = LoadNew
		
		If blnNew Then
			' For a new patient, if the active form is a Patient whose dataset has no HealthNo
			' identifier yet, the swiped fields fill that form and no new form opens.
			If TypeOf HeroApplication.ActiveForm Is Patient Then
				objPatientsDataSet = CType(HeroApplication.ActiveForm, _Interface.IPatient).PatientsDataSet
				If Not (objPatientsDataSet Is Nothing) Then
					For	Each objPatientIDType	In	objPatientsDataSet.PatientIDTypes
						' Or accumulates the flag, so any one HealthNo row sets it.
						blnHealthNo = blnHealthNo Or (objPatientIDType.Code = "HealthNo")
					Next
					If Not blnHealthNo Then
						objPatient = CType(HeroApplication.ActiveForm, Patient)
						
						objPatient.HealthNo = mstrHealthNo
						objPatient.Version = mstrVersion
						objPatient.Sex = mstrSex
						objPatient.BirthDate = mdtmBirthDate
						objPatient.ExpiryDate = mdtmExpiryDate
					End If
				End If
			End If
		Else
			Call Update()
		End If
		
		' Otherwise a new Patient form opens on mobjDataSet. A new patient's form then gets an
		' empty dataset, and an existing patient's form is refreshed.
		If objPatient Is Nothing Then
			
			objPatient = New Patient
			objPatient = CType(HeroApplication.LoadForm(objPatient, mobjDataSet), Patient)
			If blnNew Then
				objDataSet = New CdsDataSet
				objDataSet.EnforceConstraints = False
				CType(objPatient, IData).DataSet = objDataSet
			Else
				CType(objPatient, _Interface.IRecord).Refresh()
			End If
			
		End If
		
	End Sub
	
	''' <summary>
	''' Overwrites birth date, sex, and the version and expiry of HealthNo identifiers with the
	''' swiped values, then writes back only if something differed.
	''' </summary>
	Private Sub Update()
		
		Dim blnChange As Boolean
		Dim blnHealthNo As Boolean
		Dim objPatient As CdsDataSet.Patient
		Dim objPatientID As CdsDataSet.PatientID
		Dim objPatientIDType As CdsDataSet.PatientIDType
		Dim objPatientStatus As CdsDataSet.PatientStatus
		Dim drlPatientIDType As DataRelation
		Dim drwPatientIDType() As DataRow
		Dim intIDType As Integer
		Dim objDataSet As DataSet
		
		objPatient = mobjDataSet.Patients.NewPatient
		For	Each objPatient	In	mobjDataSet.Patients
			' Each pass assigns rather than accumulates, so the flag reflects the last patient
			' row.
			blnChange = (objPatient.BirthDate <> mdtmBirthDate)
			blnChange = blnChange Or (objPatient.Sex <> mstrSex)
			objPatient.BirthDate = mdtmBirthDate
			objPatient.Sex = mstrSex
		Next
		
		' The relation at index 1 is taken to lead to PatientIDType rows, and the cast on each
		' child row relies on that.
		drlPatientIDType = mobjDataSet.PatientIDs.ChildRelations.Item(1)
		For	Each objPatientID	In	mobjDataSet.PatientIDs
			drwPatientIDType = objPatientID.GetChildRows(drlPatientIDType)
			For	intIDType = 0	To drwPatientIDType.Length - 1
				objPatientIDType = CType(drwPatientIDType(intIDType), CdsDataSet.PatientIDType)
				If objPatientIDType.Code = "HealthNo" Then
					blnHealthNo = (objPatientID.Version <> mstrVersion)
					blnHealthNo = blnHealthNo Or (objPatientID.EndDate <> mdtmExpiryDate)
					blnChange = blnChange Or blnHealthNo
					objPatientID.Version = mstrVersion
					objPatientID.EndDate = mdtmExpiryDate
				End If
			Next
		Next
		
		' blnHealthNo holds the result for the last HealthNo identifier checked. When its version
		' or expiry changed, every status is reset to Open with an empty description, and
		' notifications 13 and 14 are raised.
		If blnHealthNo Then
			For	Each objPatientStatus	In	mobjDataSet.PatientStatuses
				objPatientStatus.Code = "Open"
				objPatientStatus.Description = ""
			Next
			Call HeroApplication.Notify(13, Nothing, Nothing)
			Call HeroApplication.Notify(14, Nothing, Nothing)
		End If
		
		If blnChange Then
			HeroApplication.WaitCursor(True)
			objDataSet = mobjDataSet
			Call Utility.WriteExecute(14, mobjDataSet, mobjParent, Nothing, objDataSet, False, Nothing, 0, False, 0, Nothing, False)
			HeroApplication.WaitCursor(False)
		End If
		
	End Sub
	
	Private Function YYYYMMDDToDate(ByVal strData As String) As Date
		
		' "19850317" gives 17 March 1985; an invalid month or day throws, which Parse's Catch
		' absorbs.
		YYYYMMDDToDate = New Date(CInt(Mid(strData, 1, 4)), CInt(Mid(strData, 5, 2)), CInt(Mid(strData, 7, 2)))
		
	End Function
	
	Private Function YYMMToDate(ByVal strData As String) As Date
		
		Dim intYear As Integer
		Dim intMonth As Integer
		
		intYear = CInt(Mid(strData, 1, 2))
		' Two-digit years below 50 fall in the 2000s: "2708" gives 1 August 2027, and "9912" gives
		' 1 December 1999.
		intYear = IIf(intYear < 50, 2000 + intYear, 1900 + intYear)
		intMonth = CInt(Mid(strData, 3, 2))
		' Month "00" gives the #12/30/1899# marker date instead of a real expiry.
		If intMonth Then
			YYMMToDate = New Date(intYear, intMonth, 1)
		Else
			YYMMToDate = #12/30/1899#
		End If
		
	End Function
End Class

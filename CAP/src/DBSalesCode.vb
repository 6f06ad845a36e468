''' <summary>
''' Maps one row of the SalesCode table onto properties, reading it from an OleDb reader and writing
''' it back as an insert or an update. The current password and the four previous ones are decrypted
''' when read and encrypted when saved. The key for both is hashed from the store number, sales code
''' and short cut, so those three fields must hold their stored values whenever a password is
''' converted. Save first loads the row by sales code to choose between insert and update, then
''' fills the placeholders in the query text the base class builds.
''' </summary>
Public Class DBSalesCode
	Inherits DBTable

#Region "Variables"

	''' <summary>
	''' Serves as the table name and also as the name of the column holding the sales code, both in
	''' Initalize and in Save's lookup.
	''' </summary>
	Private Const DBName As String = "SalesCode"

	Public Property SalesCode As String
	Public Property Store As Integer
	Public Property ShortCut As String
	Public Property FullName As String
	Public Property Password As String
	Public Property Commission As String
	Public Property Permission As String
	Public Property ARCode As String
	Public Property Dept As String
	Public Property LastPwd As String
	Public Property LastSecondPwd As String
	Public Property LastThirdPwd As String
	Public Property LastFourPwd As String
	Public Property ResetDate As Date
	Public Property Status As Char

#End Region

#Region "Procedures"

	Sub New()
		SalesCode = ""
		Store = 0
		ShortCut = ""
		FullName = ""
		Password = ""
		Commission = ""
		Permission = ""
		ARCode = ""
		Dept = ""
		LastPwd = ""
		LastSecondPwd = ""
		LastThirdPwd = ""
		LastFourPwd = ""
		' New records default the password reset date to 90 days after today, with no time part.
		ResetDate = Today.Add(New TimeSpan(90, 0, 0, 0))
		Status = " "
	End Sub

	Public Sub Initalize(ByVal pReader As OleDb.OleDbDataReader)
		Read(SalesCode, pReader, DBName)
		Read(Store, pReader, "StoreNumber")
		Read(ShortCut, pReader, "ShortCut")
		Read(FullName, pReader, "FullName")
		Read(Password, pReader, "Password")
		' Decrypting must come after the Store, SalesCode and ShortCut reads above, because the
		' key is built from those fields; moving it earlier would decrypt with the wrong key.
		Password = DecryptPassword(Password)
		Read(Commission, pReader, "Commission")
		Read(Permission, pReader, "Permissions")
		Read(ARCode, pReader, "ARCode")
		Read(Dept, pReader, "StaffDept")
		Read(LastPwd, pReader, "LastPwd")
		LastPwd = DecryptPassword(LastPwd)
		Read(LastSecondPwd, pReader, "Last2ndPwd")
		LastSecondPwd = DecryptPassword(LastSecondPwd)
		Read(LastThirdPwd, pReader, "Last3rdPwd")
		LastThirdPwd = DecryptPassword(LastThirdPwd)
		Read(LastFourPwd, pReader, "Last4thPwd")
		LastFourPwd = DecryptPassword(LastFourPwd)
		Read(ResetDate, pReader, "ResetPwdDate")
		Read(Status, pReader, "Status")
	End Sub

	''' <summary>
	''' An empty SalesCode on the looked-up record means no row was found, so an insert is built;
	''' otherwise an update restricted by the sales code condition is built.
	''' </summary>
	Public Sub Save()
		Dim lstDBCondition As New List(Of DBCondition)
		Dim dbCon As New DBCondition(DBName, "=", SalesCode, "Where")
		lstDBCondition.Add(dbCon)
		Dim dbSalesCode As DBSalesCode = Load(lstDBCondition)

		Dim bQuery As Boolean = False
		Dim sQuery As String = ""
		Dim dbConnection As OleDb.OleDbConnection = CAP.Data.DBMgr.getDBConnection.DBConnection

		'Save the infomartion into a database
		If (dbSalesCode.SalesCode = "") Then
			' An insert needs no Where clause, so the lookup condition is dropped before the query
			' is built.
			lstDBCondition.Clear()

			bQuery = dbSalesCode.bGetQuery(DBName, lstDBCondition, sQuery, "Insert")
		Else

			bQuery = dbSalesCode.bGetQuery(DBName, lstDBCondition, sQuery, "Update")
		End If

		If (bQuery = True) Then
			'Replace Query wording
			sQuery = ReplaceLine(sQuery, "@SalesCode", SalesCode)
			sQuery = ReplaceLine(sQuery, "@StoreNumber", Store)
			sQuery = ReplaceLine(sQuery, "@ShortCut", ShortCut)
			sQuery = ReplaceLine(sQuery, "@FullName", FullName)
			' Passwords are encrypted with the key from the current Store, SalesCode and ShortCut,
			' so saving after changing any of them re-keys every stored password.
			sQuery = ReplaceLine(sQuery, "@Password", EncryptPassword(Password))
			sQuery = ReplaceLine(sQuery, "@Commission", Commission)
			sQuery = ReplaceLine(sQuery, "@Permissions", Permission)
			sQuery = ReplaceLine(sQuery, "@ARCode", ARCode)
			sQuery = ReplaceLine(sQuery, "@StaffDept", Dept)
			sQuery = ReplaceLine(sQuery, "@LastPwd", EncryptPassword(LastPwd))
			sQuery = ReplaceLine(sQuery, "@Last2ndPwd", EncryptPassword(LastSecondPwd))
			sQuery = ReplaceLine(sQuery, "@Last3rdPwd", EncryptPassword(LastThirdPwd))
			sQuery = ReplaceLine(sQuery, "@Last4thPwd", EncryptPassword(LastFourPwd))
			' The reset date is written as year-month-day text with no time part.
			sQuery = ReplaceLine(sQuery, "@ResetPwdDate", ResetDate.ToString("yyyy-MM-dd"))
			sQuery = ReplaceLine(sQuery, "@Status", Status, True)

			'Save the infomartion into a database
			Dim dbComm As New OleDb.OleDbCommand(sQuery, dbConnection)
			dbComm.ExecuteNonQuery()

		End If
	End Sub

	Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBSalesCode
		Dim dbSalesCode As New DBSalesCode()
		' The base Load fills the blank instance from the conditions, and the result is cast back
		' to DBSalesCode.
		Return CType(Load(lstDBCondition, dbSalesCode, DBName), DBSalesCode)
	End Function

#End Region

#Region " Encryption "

	'Encrypt clients String
	Public Function EncryptPassword(ByVal sText As String) As String
		Dim sKey As String = Get256bitSCodeKey(Store, SalesCode, ShortCut)
		Return EncryptionHandler.EncryptString(sText, sKey)
	End Function

	'Decrypt clients string
	Public Function DecryptPassword(ByVal sText As String) As String
		Dim sKey As String = Get256bitSCodeKey(Store, SalesCode, ShortCut)
		Return EncryptionHandler.DecryptString(sText, sKey)
	End Function

	''' <summary>
	''' Hashes the trimmed sales code, a two-letter token for the store's first digit, and the
	''' trimmed short cut with SHA256, all taken from the current properties; for example, Store 305
	''' with sales code "AB" and short cut "X" hashes "ABthX".
	''' </summary>
	Public Function Get256bitSCodeKey(ByVal psStoreNumber As String, ByVal psSalesCode As String, ByVal psShortCut As String) As String
		Dim k As New clsSHA256
		Dim syStoreNumber As String

		syStoreNumber = Trim(Store)
		' Only the first character is replaced, so stores 3 and 305 give the same token; a store
		' number starting with "-" leaves the whole trimmed number in the key.
		Select Case Left(syStoreNumber, 1)
			Case "1"
				syStoreNumber = "on"
			Case "2"
				syStoreNumber = "tw"
			Case "3"
				syStoreNumber = "th"
			Case "4"
				syStoreNumber = "fo"
			Case "5"
				syStoreNumber = "fi"
			Case "6"
				syStoreNumber = "si"
			Case "7"
				syStoreNumber = "se"
			Case "8"
				syStoreNumber = "ei"
			Case "9"
				syStoreNumber = "ni"
			Case "0"
				syStoreNumber = "ze"
		End Select

		Get256bitSCodeKey = k.SHA256(Trim(SalesCode) & syStoreNumber & Trim(ShortCut))
	End Function

#End Region

End Class

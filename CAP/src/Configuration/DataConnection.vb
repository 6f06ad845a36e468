Imports System

Namespace Configuration

    Public Class DatabaseSettings
        Private Shared mDatabaseSettings As DatabaseSettings


        Public Property Server As String

        Public Property Provider As String


        Public Property DataPath As String

        Public Property DBName As String
        Public Property Station As Integer
        Public Property UserName As String


        Public Property Password As String

        Public Property AppPath As String
        Private Sub New()
            Provider = GetSetting("CAP Settings", "DATABASE", "Provider", "SQLOLEDB")
            Server = GetSetting("CAP Settings", "DATABASE", "Server", "dbhost.example\CAPSERVER")
            DataPath = GetSetting("CAP Settings", "DATABASE", "DATAPATH", "")

            DBName = GetSetting("CAP Settings", "DATABASE", "DBName", "CAPDATA8")


            ' Integer.Parse throws if the stored STATION value is not a whole number.
            Station = Integer.Parse(GetSetting("CAP Settings", "DATABASE", "STATION", "1"))
            UserName = GetSetting("CAP Settings", "DATABASE", "UserName", "sa")
            Password = GetSetting("CAP Settings", "DATABASE", "Password", "PASSWORD_PLACEHOLDER")
            ' BaseDirectory ends with a backslash, so GetDirectoryName returns that folder itself.
            ' For example, "C:\App\" becomes "C:\App". AppPath is never saved.
            AppPath = System.IO.Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory)
        End Sub

        Public Shared Function GetDatabaseSetting() As DatabaseSettings
            Return Instance()
        End Function

        Private Shared Function Instance()
            ' The settings are read once and cached. Later registry changes are not seen until the
            ' process restarts.
            If mDatabaseSettings Is Nothing Then
                mDatabaseSettings = New DatabaseSettings()
            End If

            Return mDatabaseSettings
        End Function

        Public Sub Save()
            ' SaveSetting stores these under the current user's VB and VBA Program Settings key,
            ' in the section GetSetting reads from.
            SaveSetting("CAP Settings", "DATABASE", "Provider", Provider)
            SaveSetting("CAP Settings", "DATABASE", "Server", Server)
            SaveSetting("CAP Settings", "DATABASE", "DATAPATH", DataPath)
            SaveSetting("CAP Settings", "DATABASE", "DBName", DBName)
            SaveSetting("CAP Settings", "DATABASE", "STATION", Station.ToString())
            SaveSetting("CAP Settings", "DATABASE", "UserName", UserName)
            SaveSetting("CAP Settings", "DATABASE", "Password", Password)
        End Sub
    End Class

    Public Class INI
        ''' <summary>
        ''' The "A" entry points pass strings as ANSI, so characters outside the system code page
        ''' are not kept.
        ''' </summary>
        Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, ByVal lpFileName As String) As Long
        Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
        Private Shared mIni As INI
        Private Shared mStation As INI
        Public Shared Function getInstance() As INI
            If (mIni Is Nothing) Then
                mIni = New INI()


                ' The path is built only on the first call. A later change to DataPath, or
                ' creating CAP.INI afterwards, has no effect on this instance. An empty DataPath
                ' gives "\CAP.INI", the root of the current drive.
                mIni.File_Name = DatabaseSettings.GetDatabaseSetting.DataPath & "\CAP.INI"
            End If
            getInstance = mIni
        End Function

        Public Shared Function getInstanceStation() As INI
            If (mStation Is Nothing) Then
                mStation = New INI()


                ' Station.INI is looked up beside the executing assembly, not under DataPath.
                Dim localPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
                mStation.File_Name = localPath & "\Station.INI"
            End If
            getInstanceStation = mStation
        End Function
        Private fileName As String
        Private fileExist As Boolean

        Public WriteOnly Property File_Name() As String
            Set(ByVal Value As String)
                ' A path that does not exist is replaced by "". The INI file must already exist
                ' before it is assigned, because this class never points at a new file.
                fileName = CheckExistence(Value)
            End Set
        End Property
        Public ReadOnly Property File() As String
            Get
                File = fileName
            End Get
        End Property

        Public ReadOnly Property FileOpen() As Boolean
            Get
                FileOpen = fileExist
            End Get
        End Property

        '-----------------------------------------------------------------------
        'checkExistence: This function checks if the file specified in 
        ' the File Name Property exists. 
        '
        'input  : string with file path.
        'output : string with file path ; 
        ' boolean indicating whether file exists or not.  
        '-----------------------------------------------------------------------
        Private Function CheckExistence(ByVal Fname As String) As String
            If (System.IO.File.Exists(Fname)) Then
                CheckExistence = Fname
                fileExist = True
            Else
                CheckExistence = ""
                fileExist = False
            End If
        End Function

        '-----------------------------------------------------------------------
        'WriteData: This function adds keys to a section .
        ' If the specified section does not exist it creates it.
        ' if the key already exists its value gets overwritten.
        '
        'input  : string with section name;
        ' string with key name;
        ' string with key value.
        'output : boolean, success or failure.  
        '-----------------------------------------------------------------------
        Public Function WriteData(ByVal sectionName As String,
         ByVal KeyName As String,
         ByVal keyValue As String) As Boolean
            Return IIf(WritePrivateProfileString(sectionName, KeyName, keyValue,
            fileName) <> 0, True, False)
        End Function

        '-----------------------------------------------------------------------
        'DeleteData: This function deletes keys from a given section .
        '
        'input  : string with section name;
        ' string with key name.
        '
        'output : boolean, success or failure.  
        '-----------------------------------------------------------------------
        Public Function DeleteData(ByVal sectionName As String,
         ByVal KeyName As String,
         ByVal keyValue As String) As Boolean
            Return IIf(WritePrivateProfileString(sectionName, KeyName, keyValue,
            fileName) <> 0, True, False)
        End Function

        '-----------------------------------------------------------------------
        'GetAllSections: This function returns section names in a string Array .
        '
        'input  : -
        ' 
        'output : array of strings with all existing sections.  
        '-----------------------------------------------------------------------
        Public Function GetAllSections()
            Dim returnString As String
            Dim stringLen As Long
            Dim n As Integer
            Dim i As Integer
            Dim sectionList As Object

            'Create a string with which to fill the buffer 
            returnString = Space$(4096)

            'n initialized as zero, array has a null entry 
            n = 0

            ' The result always has at least one element. A missing file, an empty file or a
            ' failed call gives {""}, and callers test element 0 for "".
            ReDim sectionList(n)
            sectionList(0) = ""


            ' A null section name makes the API list every section, each ending in a null. Its
            ' return value counts those nulls but not the final extra one. Example: "A\0BC\0\0"
            ' returns 5, and the loop yields {"A","BC"}. A longer list is cut at the
            ' 4096-character buffer.
            stringLen = GetPrivateProfileString(vbNullString, vbNullString,
            vbNullString, returnString, Len(returnString),
            fileName)
            If Not (stringLen > 0) Then GoTo ExitFunction

            ' The loop stops at stringLen - 1, so the null after the last name never starts an
            ' empty trailing entry.
            For i = 1 To stringLen - 1
                If StrComp(Mid(returnString, i, 1), Chr(0)) = 0 Then
                    n = n + 1
                    ReDim Preserve sectionList(n)
                Else
                    sectionList(n) = sectionList(n) & Mid(returnString, i, 1)
                End If
            Next i

ExitFunction:
            GetAllSections = sectionList
        End Function

        '-----------------------------------------------------------------------
        'GetAllKeysInSection(): This function returns keys in a given section 
        ' name in a string Array .
        '
        'input  : string, section name.
        '
        'output : array of strings with all existing keys.  
        '-----------------------------------------------------------------------
        Public Function GetAllKeysInSection(ByVal sectionName As String)
            Dim returnString As String
            Dim stringLen As Long
            Dim n As Integer
            Dim keyList(0) As Object
            Dim i As Integer

            'Create a string with which to fill the buffer 
            returnString = Space$(4096)

            'n initialized as zero, array has a null entry 
            n = 0

            keyList(0) = ""
            ' A null key name makes the API list every key in the section. This is parsed the same
            ' way as the section list.
            stringLen = GetPrivateProfileString(sectionName, vbNullString,
            vbNullString, returnString, Len(returnString),
            fileName)
            If Not (stringLen > 0) Then GoTo ExitFunction

            For i = 1 To stringLen - 1
                If StrComp(Mid(returnString, i, 1), Chr(0)) = 0 Then
                    n = n + 1
                    ReDim Preserve keyList(n)
                Else
                    keyList(n) = keyList(n) & Mid(returnString, i, 1)
                End If
            Next i

ExitFunction:
            GetAllKeysInSection = keyList
        End Function


        '-----------------------------------------------------------------------
        'GetAllKeysValuesInSection(): This function returns key names and their
        ' values in a 2 dimensions array of strings.
        '
        'input  : string, section name.
        '
        'output : array of strings with all existing key names and values.  
        '-----------------------------------------------------------------------
        Public Function GetAllKeysValuesInSection(ByVal sectionName As String)

            Dim returnString As String
            Dim n As Integer
            Dim keyList As Object
            Dim keyAndValueList As Object

            ' If the file was missing when File_Name was set, the result is the single row ("", "")
            ' of an empty section.
            GetAllKeysValuesInSection = New Object(0, 1) {{"", ""}}
            If Not fileExist Then GoTo ExitFunction

            'Create a string with which to fill the buffer 
            returnString = Space$(255)

            keyList = GetAllKeysInSection(sectionName)
            ' Row n holds the key in column 0 and its value in column 1. An empty section gives a
            ' single row ("", "").
            ReDim keyAndValueList(UBound(keyList), 1)
            For n = LBound(keyList) To UBound(keyList)
                keyAndValueList(n, 0) = keyList(n)
                ' The same 255-character buffer is reused for every key. Only the text before the
                ' first null is kept, so leftovers from a longer earlier value never leak in.
                ' Longer values are truncated.
                keyAndValueList(n, 1) = IIf(GetPrivateProfileString(sectionName,
                CStr(keyList(n)),
                "",
                returnString,
                Len(returnString),
                fileName) <> 0, Left(returnString,
                InStr(returnString, Chr(0)) - 1), "")
            Next n

            GetAllKeysValuesInSection = keyAndValueList
ExitFunction:
        End Function
        Public Function getvalue(ByVal sectionName As String, ByVal KeyName As String, Optional ByVal sDefaultVal As String = "") As String
            getvalue = ""
            Dim stringLen As Integer
            Dim returnString As String

            returnString = Space$(255)
            stringLen = GetPrivateProfileString(sectionName, KeyName, sDefaultVal, returnString, Len(returnString), fileName)

Getvalue_Init:
            ' For a missing key the API copies sDefaultVal, so the default comes back. A zero
            ' length, as with an empty default, returns "".
            If (stringLen > 0) Then
                getvalue = Left(returnString, InStr(returnString, Chr(0)) - 1)
            Else
                getvalue = ""

            End If
Getvalue_Init_done:
            getvalue = getvalue
        End Function

        '-----------------------------------------------------------------------
        'FindKeyInFile(): This function looks for the specified key 
        ' name in all the sections in the initialization file.
        '
        'input  : string, key name.
        '
        'output : array of strings with sections that have the specified 
        ' key. empty array if key name not found.
        '-----------------------------------------------------------------------
        Public Function FindKeyInFile(ByVal KeyName As String)
            Dim n As Integer
            Dim i As Integer
            Dim sectionNames As Object
            Dim itemList As Object

            n = 0
            ReDim itemList(n)
            itemList(0) = ""

            sectionNames = GetAllSections()
            ' An empty or missing file yields {""}, which is skipped here, so the result stays
            ' {""}.
            If UBound(sectionNames) > -1 And CStr(sectionNames(0)) <> "" Then

                For n = LBound(sectionNames) To UBound(sectionNames)
                    If FindKeyInSection(CStr(sectionNames(n)), KeyName) Then

                        ' i starts at 0, so the first matching section overwrites the placeholder
                        ' "" entry.
                        ReDim Preserve itemList(i)
                        itemList(i) = sectionNames(n)
                        i = i + 1
                    End If

                Next n
            End If
            FindKeyInFile = itemList
            Exit Function
        End Function


        '-----------------------------------------------------------------------
        'FindKeyInSection(): Tests if the given key name exists in the
        ' given section. 
        '
        'input  : string with section name;
        ' string with key name.
        '
        'output : boolean, success or failure.  
        '-----------------------------------------------------------------------
        Public Function FindKeyInSection(ByVal sectionName As String,
         ByVal KeyName As String) As Boolean
            FindKeyInSection = False
            Dim i As Integer
            Dim keyList As Object

            keyList = GetAllKeysInSection(sectionName)
            For i = LBound(keyList) To UBound(keyList)
                ' vbTextCompare makes key matching case-insensitive.
                If StrComp(CStr(keyList(i)), KeyName, vbTextCompare) = 0 Then
                    FindKeyInSection = True
                    Exit Function
                End If
            Next i
        End Function


        '-----------------------------------------------------------------------
        'FindValueInSection(): Searches within the given section for the 
        ' given value. If a match is found it populates an 
        ' Array with the key names having such values.
        '
        'input  : string with section name;
        ' string with value.
        '
        'output : array of strings with keys having the given value on 
        ' the given section. empty array if value not found.  
        '-----------------------------------------------------------------------
        Public Function FindValueInSection(ByVal sectionName As String, ByVal keyValue As String)
            Dim n As Integer
            Dim i As Integer
            Dim itemList As Object
            Dim itemsAndValues As Object

            n = 0
            ReDim itemList(n)
            itemList(0) = ""

            itemsAndValues = GetAllKeysValuesInSection(sectionName)
            For i = LBound(itemsAndValues) To UBound(itemsAndValues)

                ' Values are matched case-insensitively.
                If StrComp(CStr(itemsAndValues(i, 1)), keyValue, vbTextCompare) = 0 Then

                    ReDim Preserve itemList(n)
                    itemList(n) = itemsAndValues(i, 0)
                    n = n + 1
                End If
            Next i

            FindValueInSection = itemList

        End Function

        '-----------------------------------------------------------------------
        'FindValueInFile(): Searches for the given value throughout the
        ' initialization file. If a match is found it populates an 
        ' Array with the key names and section names containing such 
        ' a value.
        '
        'input  : string, value.
        '
        'output : matrix, string array with section names and key names.  
        '-----------------------------------------------------------------------
        Public Function FindValueInFile(ByVal keyValue As String)
            Dim i As Integer
            Dim n As Integer
            Dim l As Integer
            Dim sectionNames As Object
            Dim valueList As Object
            Dim keyList As Object
            Dim temp As Object
            Dim itemList As Object

            l = 0
            ReDim valueList(l)
            ReDim keyList(l)
            valueList(l) = ""
            keyList(l) = ""

            sectionNames = GetAllSections()
            For n = LBound(sectionNames) To UBound(sectionNames)
                temp = FindValueInSection(CStr(sectionNames(n)), keyValue)
                If UBound(temp) > -1 And temp(0) <> "" Then
                    ' l is the next free slot. Growing to l + UBound(temp) fits every match from
                    ' this section. Example: l = 1 with two matches (UBound 1) resizes to index 2,
                    ' filling slots 1 and 2.
                    ReDim Preserve valueList(l + UBound(temp))
                    ReDim Preserve keyList(l + UBound(temp))
                    For i = LBound(temp) To UBound(temp)
                        valueList(l) = sectionNames(n)
                        keyList(l) = temp(i)
                        l = l + 1
                    Next i
                End If
            Next n
            ' Column 0 holds the section and column 1 the key. If nothing matched, the result is a
            ' single row ("", "").
            ReDim itemList(UBound(valueList), 1)
            itemList(0, 0) = ""
            itemList(0, 1) = ""

            For n = LBound(valueList) To UBound(valueList)
                itemList(n, 0) = valueList(n)
                itemList(n, 1) = keyList(n)
            Next n

            FindValueInFile = itemList

        End Function

        '-----------------------------------------------------------------------
        'RenameSection(): Deletes the existing section and creates a new
        ' section with the new name and the same key names-values.
        '
        'input  : string with current section name;
        ' string with target/new section name.
        '
        'output : boolean, success or failure.  
        '-----------------------------------------------------------------------
        Public Function RenameSection(ByVal sectionName As String,
         ByVal newSectionName As String) As Boolean
            RenameSection = False
            Dim i As Integer
            Dim keysAndValues As Object

            keysAndValues = GetAllKeysValuesInSection(sectionName)

            ' The keys are read above, before this call, because passing Nothing as the key
            ' removes the whole section with all its keys.
            If DeleteData(sectionName, Nothing, Nothing) Then
                ' An empty section is rewritten as one dummy key that is then deleted. This leaves
                ' just the new section header.
                If UBound(keysAndValues) = 0 Then
                    If CStr(keysAndValues(0, 0)) = "" Then
                        If WriteData(newSectionName, "dummy", "") Then
                            If WriteData(newSectionName, "dummy", Nothing) Then RenameSection = True : Exit Function
                        End If
                    End If
                End If
                ' WriteData overwrites keys that already exist. Renaming onto an existing section
                ' therefore merges both sets of keys.
                For i = LBound(keysAndValues) To UBound(keysAndValues)
                    WriteData(newSectionName,
             CStr(keysAndValues(i, 0)),
             CStr(keysAndValues(i, 1)))
                Next i
                RenameSection = True
            End If
        End Function


        '-----------------------------------------------------------------------
        'RenameKey(): Deletes the existing key name and creates a new key
        ' name with the same value in the given section.
        '
        'input  : string with section name;
        ' string with the current key name;
        ' string with the target/new key name.
        '
        'output : boolean, success or failure.  
        '-----------------------------------------------------------------------
        Public Function RenameKey(ByVal sectionName As String,
        ByVal KeyName As String,
        ByVal newKeyName As String) As Boolean
            RenameKey = False
            Dim tempKeyValue As String

            ' The value is read before the delete because the delete removes it. A missing key is
            ' recreated under the new name with an empty value.
            tempKeyValue = getvalue(sectionName, KeyName, "")

            ' Passing Nothing as the value removes only this key from the section.
            If DeleteData(sectionName, KeyName, Nothing) Then
                WriteData(sectionName, newKeyName, tempKeyValue)
                RenameKey = True
            End If
        End Function

    End Class
    Public Class Printer
        Public Shared PrinterOn As Boolean

        Public Property FormLength As Integer

        Public Property FormType As String

        Public Property FormWidth As Integer

        Public Property PrinterName As String

        Public Property PrinterType As String

        Public Sub New(index As Integer)
            ' Each printer has its own registry section, such as "PRINTER2" for index 2. CInt
            ' throws if a stored form size is not numeric.
            FormLength = CInt(GetSetting("CAP Settings", "PRINTER" & index, "FormLength", "0"))
            FormType = GetSetting("CAP Settings", "PRINTER" & index, "FormType", "")
            FormWidth = CInt(GetSetting("CAP Settings", "PRINTER" & index, "FormWidth", "0"))
            PrinterName = GetSetting("CAP Settings", "PRINTER" & index, "PrinterName", "")
            PrinterType = GetSetting("CAP Settings", "PRINTER" & index, "PrinterType", "")


            ' PrinterOn is Shared: PrinterContainer sets it, True only when one of its printers is on.
        End Sub


    End Class

End Namespace

' Loads registration details from the CAPURM section of WINREGS.INI in the database data path.
' Instance creates the object on first call and caches it in a shared field, so the file is read
' once and every later caller gets the same values. If the file does not open, the constructor
' returns early and every property stays Nothing instead of empty.
Imports CAP.Model.Domain
Namespace Configuration
Public Class Registration


    Private Shared mRegistration As Registration

   
    Public Property Company() As String
    Public Property Address() As String
    Public Property Address2() As String
    Public Property City() As String
    Public Property State() As String
    Public Property ZipCode() As String
    Public Property Country() As String
    Public Property Web() As String

    Public Property stations() As String
    Private Sub New()
        Dim lINI As New INI
        Dim lHeader As String = "CAPURM"
        lINI.File_Name = DatabaseSettings.GetDatabaseSetting.DataPath & "\WINREGS.INI"

        If Not lINI.FileOpen Then
            Exit Sub
        End If
        ' Each key is read with an empty default passed to getvalue.
        Company = lINI.getvalue(lHeader, "Company", "")
        Address = lINI.getvalue(lHeader, "Address", "")
        Address2 = lINI.getvalue(lHeader, "Address2", "")
        City = lINI.getvalue(lHeader, "City", "")
        State = lINI.getvalue(lHeader, "State", "")
        ZipCode = lINI.getvalue(lHeader, "ZipCode", "")
        Country = lINI.getvalue(lHeader, "Country", "")
        Web = lINI.getvalue(lHeader, "Web", "")
        stations = lINI.getvalue(lHeader, "Stations", "")
    End Sub
    Public Shared Function Instance() As Registration
        If mRegistration Is Nothing Then
            mRegistration = New Registration
        End If
        Return mRegistration
    End Function
End Class
End Namespace

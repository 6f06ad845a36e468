' Stand-in for the POS for .NET receipt printer device (Microsoft.PointOfService): the real
' assembly ships only with the POS for .NET SDK, no NuGet feed serves it, and no printer is
' attached here. Instead of printing, this printer writes a journal that a run can read back.
' Journal: each print call appends one line to the file named by the environment variable
' POSPRINTER_JOURNAL, or to PosPrinter.journal.txt in the temp folder (Path.GetTempPath) when it
' is unset. A line holds tab-separated fields: the device's logical name, the call, and its
' arguments. Control characters in text are written as <CR>, <LF>, <ESC>, <TAB>, or <xHH>.
' The calls written are TransactionPrint, PrintNormal, PrintBarCode, PrintBitmap and CutPaper.
' Open, Claim, Release, Close, DeviceEnabled, ClearOutput and MapMode are not written, but the
' order rules are kept: Claim needs Open, DeviceEnabled needs Claim, printing needs
' DeviceEnabled; a call out of order throws InvalidOperationException.

Imports System.IO
Imports System.Text

Namespace Microsoft.PointOfService

    ''' <summary>What PosExplorer.CreateInstance returns; the caller casts it to PosPrinter.</summary>
    Public MustInherit Class PosDevice
    End Class

    Public Class PosPrinter
        Inherits PosDevice

        Private Const JournalVariable As String = "POSPRINTER_JOURNAL"

        Private ReadOnly logicalName As String
        Private isOpen As Boolean
        Private isClaimed As Boolean
        Private isEnabled As Boolean

        Friend Sub New(logicalName As String)
            Me.logicalName = logicalName
        End Sub

        Public Property MapMode As MapMode = MapMode.Dots

        Public Sub Open()
            Require(Not isOpen, "Open needs the device closed")
            isOpen = True
        End Sub

        ''' <summary>The timeout, in milliseconds, is not used: nothing else holds the device.</summary>
        Public Sub Claim(timeout As Integer)
            Require(isOpen, "Claim needs the device open")
            isClaimed = True
        End Sub

        Public Sub Release()
            Require(isClaimed, "Release needs the device claimed")
            isEnabled = False
            isClaimed = False
        End Sub

        Public Sub Close()
            Require(isOpen, "Close needs the device open")
            isEnabled = False
            isClaimed = False
            isOpen = False
        End Sub

        Public Property DeviceEnabled As Boolean
            Get
                Return isEnabled
            End Get
            Set(value As Boolean)
                Require(isClaimed, "DeviceEnabled needs the device claimed")
                isEnabled = value
            End Set
        End Property

        Public Sub TransactionPrint(station As PrinterStation, control As PrinterTransactionControl)
            Require(isEnabled, "TransactionPrint needs the device enabled")
            Write("TransactionPrint", station.ToString(), control.ToString())
        End Sub

        Public Sub PrintNormal(station As PrinterStation, data As String)
            Require(isEnabled, "PrintNormal needs the device enabled")
            Write("PrintNormal", station.ToString(), data)
        End Sub

        Public Sub PrintBarCode(station As PrinterStation, data As String, symbology As BarCodeSymbology,
                                height As Integer, width As Integer, alignment As Integer,
                                textPosition As BarCodeTextPosition)
            Require(isEnabled, "PrintBarCode needs the device enabled")
            Write("PrintBarCode", station.ToString(), data, symbology.ToString(), height.ToString(),
                  width.ToString(), alignment.ToString(), textPosition.ToString())
        End Sub

        Public Sub PrintBitmap(station As PrinterStation, fileName As String, width As Integer, alignment As Integer)
            Require(isEnabled, "PrintBitmap needs the device enabled")
            Write("PrintBitmap", station.ToString(), fileName, width.ToString(), alignment.ToString())
        End Sub

        ''' <summary>The percentage is written as given; 100 is a full cut.</summary>
        Public Sub CutPaper(percentage As Integer)
            Require(isEnabled, "CutPaper needs the device enabled")
            Write("CutPaper", percentage.ToString())
        End Sub

        ''' <summary>Nothing is ever waiting: each call is written to the journal at once.</summary>
        Public Sub ClearOutput()
            Require(isClaimed, "ClearOutput needs the device claimed")
        End Sub

        Private Sub Require(condition As Boolean, message As String)
            If Not condition Then
                Throw New InvalidOperationException("PosPrinter '" & logicalName & "': " & message & ".")
            End If
        End Sub

        Private Sub Write(ParamArray fields As String())
            Dim line As New StringBuilder(Visible(logicalName))
            For Each field As String In fields
                line.Append(ControlChars.Tab).Append(Visible(field))
            Next
            line.Append(Environment.NewLine)
            File.AppendAllText(JournalPath(), line.ToString())
        End Sub

        Private Shared Function JournalPath() As String
            Dim journal As String = Environment.GetEnvironmentVariable(JournalVariable)
            If String.IsNullOrEmpty(journal) Then
                journal = Path.Combine(Path.GetTempPath(), "PosPrinter.journal.txt")
            End If
            Return journal
        End Function

        ''' <summary>The text with each control character spelled out, so a call stays on one line.</summary>
        Private Shared Function Visible(text As String) As String
            If text Is Nothing Then
                Return ""
            End If
            Dim result As New StringBuilder()
            For Each c As Char In text
                Select Case c
                    Case ControlChars.Cr
                        result.Append("<CR>")
                    Case ControlChars.Lf
                        result.Append("<LF>")
                    Case ChrW(27)
                        result.Append("<ESC>")
                    Case ControlChars.Tab
                        result.Append("<TAB>")
                    Case Else
                        If AscW(c) < 32 Then
                            result.Append("<x").Append(AscW(c).ToString("X2")).Append(">")
                        Else
                            result.Append(c)
                        End If
                End Select
            Next
            Return result.ToString()
        End Function

    End Class

End Namespace

' Builds the cash-drawer screens' part of the XML style sheet. Each nested class takes the whole
' style-sheet XmlDocument and the path of its parent node, adds its own element name, and fills
' its properties by reading child paths through XMLPharser. Text values come from getString, grid
' header lists from getListOfString, and buttons are built as ButtonTemplate objects. Each button
' gets a child path plus a directory string read from the same section. In each constructor, the
' directory must be read before any ButtonTemplate is created, since it is handed over at
' construction.
Imports System.Xml
Imports CAP.DataAccessLayer
Imports CAP.BusinessLogicLayer

Namespace PresentationModel.StyleSheet
    Partial Public Class XMLStyleSheet

        ''' <summary>
        ''' Reads the AgeVerify section. With XMLLevel "Root", Year comes from "Root/AgeVerify/Year"
        ''' and the Skip button from "Root/AgeVerify/Skip".
        ''' </summary>
        Public Class cAgeVerify
            Public Property Title As String
            ''' <summary>
            ''' Kept private because it only feeds the ButtonTemplate constructor below and is never
            ''' read by callers.
            ''' </summary>
            Private Property Directory As String
            Public Property Skip As ButtonTemplate
            Public Property Year As String
            Public Property Month As String
            Public Property Day As String


            Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
                Dim Pharser As New XMLPharser
                Dim Path As String
                ' XMLLevel is passed ByVal, so extending it here changes only the local copy and
                ' leaves the caller's path free for the next section.
                XMLLevel = XMLLevel + "/AgeVerify"


                ' Read before Skip is built so that the button gets this section's directory
                ' rather than Nothing.
                Path = XMLLevel + "/directory"
                Me.Directory = Pharser.getString(FullXML, Path)

                Path = XMLLevel + "/Title"
                Me.Title = Pharser.getString(FullXML, Path)

                Path = XMLLevel + "/Year"
                Me.Year = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/Month"
                Me.Month = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/Day"
                Me.Day = Pharser.getString(FullXML, Path)

                Path = XMLLevel + "/Skip"
                ' The button reads its own settings from the Skip node, relative to the directory
                ' found above.
                Me.Skip = New ButtonTemplate(FullXML, Path, Me.Directory)

            End Sub

        End Class

        ''' <summary>
        ''' Reads the BPL section: one title and three choice buttons that all share a single
        ''' directory value.
        ''' </summary>
        Public Class cBPL

            Public Property Choice1 As ButtonTemplate
            Public Property Choice2 As ButtonTemplate
            Public Property Choice3 As ButtonTemplate
            Public Property Title As String
            Private Property Directory As String

            Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
                Dim Pharser As New XMLPharser
                Dim Path As String
                XMLLevel = XMLLevel + "/BPL"


                Path = XMLLevel + "/Title"
                Me.Title = Pharser.getString(FullXML, Path)
                ' Must stay ahead of the Choice buttons, because all three are constructed with
                ' this value.
                Path = XMLLevel + "/directory"
                Me.Directory = Pharser.getString(FullXML, Path)

                Path = XMLLevel + "/Choice1"
                Me.Choice1 = New ButtonTemplate(FullXML, Path, Me.Directory)
                Path = XMLLevel + "/Choice2"
                Me.Choice2 = New ButtonTemplate(FullXML, Path, Me.Directory)
                Path = XMLLevel + "/Choice3"
                Me.Choice3 = New ButtonTemplate(FullXML, Path, Me.Directory)

            End Sub

        End Class

        ''' <summary>
        ''' Reads the CancelTenders section: a title and the column header texts for a grid.
        ''' </summary>
        Public Class cCancelTenders
            Public Property Title As String
            Public Property DGVHeader As List(Of String)

            Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
                Dim Pharser As New XMLPharser
                Dim Path As String
                XMLLevel = XMLLevel + "/CancelTenders"


                Path = XMLLevel + "/Title"
                Me.Title = Pharser.getString(FullXML, Path)

                Path = XMLLevel + "/dgv"
                ' The headers come from the dgv node as a list of strings rather than one value,
                ' so the grid can take one entry per column.
                Me.DGVHeader = Pharser.getListOfString(FullXML, Path)

            End Sub

        End Class

        ''' <summary>
        ''' Reads the CashDrawerReport section: the title sits at section level and every other text
        ''' sits one level deeper under Labels.
        ''' </summary>
        Public Class cCashDrawerReport
            Public Property Title As String
            Public Property Station As String
            Public Property SalesCode As String
            Public Property AllDay As String
            Public Property SelectTime As String
            Public Property Start As String
            ''' <summary>
            ''' Filled from an element also named EndT.
            ''' </summary>
            Public Property EndT As String
            Public Property Print As String


            Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
                Dim Pharser As New XMLPharser
                Dim Path As String
                XMLLevel = XMLLevel + "/CashDrawerReport"


                Path = XMLLevel + "/Title"
                Me.Title = Pharser.getString(FullXML, Path)

                ' From here the path includes /Labels, so Station resolves to
                ' ".../CashDrawerReport/Labels/Station", while Title above came from
                ' ".../CashDrawerReport/Title". Any new section-level value must be read before
                ' this reassignment.
                XMLLevel = XMLLevel + "/Labels"
                Path = XMLLevel + "/Station"
                Me.Station = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/SalesCode"
                Me.SalesCode = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/AllDay"
                Me.AllDay = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/SelectTime"
                Me.SelectTime = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/Start"
                Me.Start = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/EndT"
                Me.EndT = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/Print"
                Me.Print = Pharser.getString(FullXML, Path)

            End Sub

        End Class
        ''' <summary>
        ''' Reads the CashDrawerResults section: label texts plus a Print button built from the
        ''' section's directory.
        ''' </summary>
        Public Class cCashDrawerResults
            Private Property Directory As String
            Public Property Title As String
            Public Property From As String
            Public Property ToR As String
            Public Property OnR As String
            Public Property SalesCode As String
            Public Property Station As String
            Public Property PrintButton As ButtonTemplate

            Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
                Dim Pharser As New XMLPharser
                Dim Path As String
                XMLLevel = XMLLevel + "/CashDrawerResults"


                Path = XMLLevel + "/Title"
                Me.Title = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/From"
                Me.From = Pharser.getString(FullXML, Path)
                ' The XML elements To and On are stored in ToR and OnR; renaming the properties
                ' does not change the element names being read.
                Path = XMLLevel + "/To"
                Me.ToR = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/On"
                Me.OnR = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/SalesCode"
                Me.SalesCode = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/Station"
                Me.Station = Pharser.getString(FullXML, Path)

                ' Read after the labels but still before PrintButton, which needs it at
                ' construction.
                Path = XMLLevel + "/directory"
                Me.Directory = Pharser.getString(FullXML, Path)

                Path = XMLLevel + "/Print"
                Me.PrintButton = New ButtonTemplate(FullXML, Path, Me.Directory)

            End Sub

        End Class
        ''' <summary>
        ''' Reads the label texts of the password change screen from the ChangePassword section.
        ''' </summary>
        Public Class cChangePassword
            Public Property SalesCode As String
            Public Property CurrentPassword As String
            Public Property NewPassword As String
            Public Property ConfirmPassword As String

            Public Property Title As String

            Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
                Dim Pharser As New XMLPharser
                Dim Path As String
                XMLLevel = XMLLevel + "/ChangePassword"

                ' The path is extended with /Labels before any read, so all five values, Title
                ' included, come from under ".../ChangePassword/Labels".
                XMLLevel = XMLLevel + "/Labels"
                Path = XMLLevel + "/SalesCode"
                Me.SalesCode = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/CurrentPassword"
                Me.CurrentPassword = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/NewPassword"
                Me.NewPassword = Pharser.getString(FullXML, Path)
                Path = XMLLevel + "/ConfirmPassword"
                Me.ConfirmPassword = Pharser.getString(FullXML, Path)

                Path = XMLLevel + "/Title"
                Me.Title = Pharser.getString(FullXML, Path)

            End Sub
        End Class

        Partial Public Class cCommon
            ''' <summary>
            ''' This part of cCommon declares shared labels plus a background and a font template.
            ''' It fills none of them itself.
            ''' </summary>
            Public Property Background As BackgroundTemplate
            Public Property Font As FontTemplate
            Public Property currencyCode As String
            Public Property FrequentBuyerAward As String
            Public Property frmLayawayPullupTitle As String
            Public Property frmChangeDueTitle As String
            Public Property frmPullUpList As String

            Public Property Name As String
            Public Property Reference As String
            Public Property oDate As String

            Public Property SalesCode As String

            Public Property Total As String
            Public Property Qty As String
            Public Property SL As String
            Public Property Description As String
            Public Property Price As String
            Public Property Invoice As String
            Public Property Station As String
            Public Property Store As String


            ''' <summary>
            ''' Totals and tax message texts, held as plain strings like the labels above.
            ''' </summary>
            Public Property Subtotal As String
            Public Property Amount As String
            Public Property StateTaxMsg As String
            Public Property CityTaxMsg As String
            Public Property CountyTaxMsg As String
            Public Property Balance As String
            Public Property Currency As String

        End Class


    End Class
End Namespace

' Turns parsed XML stylesheet sections into style objects for the main view's operation and top
' button rows and for the AgeVerify, BPL, CashDrawerResults, CashDrawerReport, ChangePassword and
' customer account details sections. Each constructor receives either the XMLStyleSheet root or,
' for cSet3, an operations set node, along with a font and a directory string. It copies the
' section's text values into private backing properties and builds a cButton for each button node
' from that node, the directory and the font. Text and font values are fixed at construction
' behind read-only wrappers, while button properties keep public setters.
Namespace Model.Domain
    Partial Public Class StyleSheet


        Partial Public Class cMainView

            Partial Public Class cOperations

                Partial Public Class cSet3

                    ''' <summary>
                    ''' Takes the operations set node itself rather than the stylesheet root, so the
                    ''' caller must first walk down to the MainView operations set before calling.
                    ''' Each of the six buttons reads the same-named child of that node. ByRef on
                    ''' XMLSet and oFont leaves the caller's variables unchanged because neither
                    ''' parameter is reassigned here.
                    ''' </summary>
                    Public Sub New(ByRef XMLSet As CAP.PresentationModel.StyleSheet.XMLStyleSheet.cMainView.cOperations.cOperationsSet3, ByRef oFont As DomainModel.Font, directory As String)
                        MyBase.New()
                        ' The cButton argument order is node, directory, font, which differs from
                        ' this constructor's own order of node, font, directory. Keep the order
                        ' straight when adding a button.
                        Quote = New cButton(XMLSet.Quote, directory, oFont)
                        PickList = New cButton(XMLSet.PickList, directory, oFont)
                        Fintech = New cButton(XMLSet.Fintech, directory, oFont)
                        ROA = New cButton(XMLSet.ROA, directory, oFont)
                        Calendar = New cButton(XMLSet.Calendar, directory, oFont)
                        Config = New cButton(XMLSet.Config, directory, oFont)
                    End Sub
                End Class

            End Class

            ''' <summary>
            ''' Holds one cButton per child of MainView.TopButtons. A new button needs both a
            ''' property here and a matching line in the constructor; otherwise the property stays
            ''' Nothing.
            ''' </summary>
            Public Class cTopButtons
                Public Property Item As cButton
                Public Property Exceptions As cButton
                Public Property HotKeys As cButton
                Public Property Names As cButton
                Public Property OpenDept As cButton
                Public Property Operations As cButton
                Public Property PriceCheck As cButton
                Public Property Quantity As cButton
                Public Property Remarks As cButton
                Public Property Tender As cButton

                ''' <summary>
                ''' Every button is reached through XMLClass.MainView.TopButtons. MainView and
                ''' TopButtons must therefore be non-Nothing, or the first assignment throws a
                ''' NullReferenceException before any button is built.
                ''' </summary>
                Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, ByRef oFont As DomainModel.Font, directory As String)
                    MyBase.New()
                    'Top
                    Item = New cButton(XMLClass.MainView.TopButtons.Item, directory, oFont)
                    ' All ten buttons share the same directory and font, so they differ only by
                    ' the XML node each one reads.
                    Exceptions = New cButton(XMLClass.MainView.TopButtons.Exceptions, directory, oFont)
                    HotKeys = New cButton(XMLClass.MainView.TopButtons.HotKeys, directory, oFont)
                    Names = New cButton(XMLClass.MainView.TopButtons.Names, directory, oFont)
                    OpenDept = New cButton(XMLClass.MainView.TopButtons.OpenDept, directory, oFont)
                    Operations = New cButton(XMLClass.MainView.TopButtons.Operations, directory, oFont)
                    PriceCheck = New cButton(XMLClass.MainView.TopButtons.PriceCheck, directory, oFont)
                    Quantity = New cButton(XMLClass.MainView.TopButtons.Quantity, directory, oFont)
                    Remarks = New cButton(XMLClass.MainView.TopButtons.Remarks, directory, oFont)
                    Tender = New cButton(XMLClass.MainView.TopButtons.Tender, directory, oFont)
                End Sub
            End Class
        End Class

        ''' <summary>
        ''' Exposes the AgeVerify section's Title, Year, Month and Day strings read-only, together
        ''' with the font the section was built with and a Skip button that uses the same font.
        ''' </summary>
        Public Class cAgeVerify

            ''' <summary>
            ''' Private backing property that only the constructor assigns, so sFont keeps returning
            ''' the font passed at construction.
            ''' </summary>
            Private Property pFont As DomainModel.Font
            Public ReadOnly Property sFont As DomainModel.Font
                Get
                    Return pFont
                End Get
            End Property
            Private Property pTitle As String
            Public ReadOnly Property Title As String
                Get
                    Return pTitle
                End Get
            End Property
            ''' <summary>
            ''' Year, Month and Day are kept as the strings found in the XML; nothing here parses or
            ''' checks them.
            ''' </summary>
            Private Property pYear As String
            Public ReadOnly Property Year As String
                Get
                    Return pYear
                End Get
            End Property
            Private Property pMonth As String
            Public ReadOnly Property Month As String
                Get
                    Return pMonth
                End Get
            End Property
            Private Property pDay As String
            Public ReadOnly Property Day As String
                Get
                    Return pDay
                End Get
            End Property
            ''' <summary>
            ''' Unlike the text values, Skip has a public setter, so callers can replace the button
            ''' after construction.
            ''' </summary>
            Public Property Skip As cButton

            ''' <summary>
            ''' Font is passed ByVal here but ByRef in the main view constructors. Because neither
            ''' constructor reassigns it, callers see the same behaviour either way.
            ''' </summary>
            Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As DomainModel.Font, directory As String)
                pFont = oFont
                ' Skip is built before the text values are read. XMLClass.AgeVerify must be
                ' non-Nothing before this line, otherwise nothing is stored.
                Skip = New cButton(XMLClass.AgeVerify.Skip, directory, oFont)
                pTitle = XMLClass.AgeVerify.Title
                pYear = XMLClass.AgeVerify.Year
                pMonth = XMLClass.AgeVerify.Month
                pDay = XMLClass.AgeVerify.Day
            End Sub
        End Class

        ''' <summary>
        ''' Holds the BPL section's title and three choice buttons, together with the font they were
        ''' built with.
        ''' </summary>
        Public Class cBPL
            Private Property pFont As DomainModel.Font
            Public ReadOnly Property sFont As DomainModel.Font
                Get
                    Return pFont
                End Get
            End Property
            Private Property pTitle
            Public ReadOnly Property Title As String
                Get
                    Return pTitle
                End Get
            End Property
            ''' <summary>
            ''' The three choices are separate properties rather than a collection, so code that
            ''' walks them must name each one.
            ''' </summary>
            Public Property Choice1 As cButton
            Public Property Choice2 As cButton
            Public Property Choice3 As cButton

            ''' <summary>
            ''' The title is copied first, then Choice1 through Choice3 are built in order from
            ''' XMLClass.BPL with the shared directory and font.
            ''' </summary>
            Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As DomainModel.Font, directory As String)
                pFont = oFont
                pTitle = XMLClass.BPL.Title
                Choice1 = New cButton(XMLClass.BPL.Choice1, directory, oFont)
                Choice2 = New cButton(XMLClass.BPL.Choice2, directory, oFont)
                Choice3 = New cButton(XMLClass.BPL.Choice3, directory, oFont)
            End Sub
        End Class

        ''' <summary>
        ''' Holds the CashDrawerResults section's text values for Title, From, ToR, OnR, SalesCode
        ''' and Station, plus a print button and the font used for it.
        ''' </summary>
        Public Class cCashDrawerResults
            ''' <summary>
            ''' PrintButton is the only member with a public setter; every string and the font are
            ''' read-only after construction.
            ''' </summary>
            Public Property PrintButton As cButton
            Private Property pFont As DomainModel.Font
            Public ReadOnly Property sFont As DomainModel.Font
                Get
                    Return pFont
                End Get
            End Property

            Private Property pTitle As String
            Public ReadOnly Property Title As String
                Get
                    Return pTitle
                End Get
            End Property
            Private Property pFrom As String
            Public ReadOnly Property From As String
                Get
                    Return pFrom
                End Get
            End Property
            Private Property pToR As String
            Public ReadOnly Property ToR As String
                Get
                    Return pToR
                End Get
            End Property
            Private Property pOnR As String
            Public ReadOnly Property OnR As String
                Get
                    Return pOnR
                End Get
            End Property
            Private Property pSalesCode As String
            Public ReadOnly Property SalesCode As String
                Get
                    Return pSalesCode
                End Get
            End Property
            Private Property pStation As String
            Public ReadOnly Property Station As String
                Get
                    Return pStation
                End Get
            End Property

            ''' <summary>
            ''' Copies six strings from XMLClass.CashDrawerResults, then builds PrintButton from its
            ''' PrintButton node. A Nothing string in the XML is stored unchanged and returned by
            ''' the matching property.
            ''' </summary>
            Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As DomainModel.Font, directory As String)
                pFont = oFont
                pTitle = XMLClass.CashDrawerResults.Title
                pFrom = XMLClass.CashDrawerResults.From
                pToR = XMLClass.CashDrawerResults.ToR
                pOnR = XMLClass.CashDrawerResults.OnR
                pSalesCode = XMLClass.CashDrawerResults.SalesCode
                pStation = XMLClass.CashDrawerResults.Station
                PrintButton = New cButton(XMLClass.CashDrawerResults.PrintButton, directory, oFont)
            End Sub
        End Class

        ''' <summary>
        ''' All eight values, Print included, are strings copied from XMLClass.CashDrawerReport
        ''' rather than cButton objects, and the class exposes no sFont property.
        ''' </summary>
        Public Class cCashDrawerReport
            Private Property pTitle As String
            Public ReadOnly Property Title As String
                Get
                    Return pTitle
                End Get
            End Property
            Private Property pStation As String
            Public ReadOnly Property Station As String
                Get
                    Return pStation
                End Get
            End Property
            Private Property pSalesCode As String
            Public ReadOnly Property SalesCode As String
                Get
                    Return pSalesCode
                End Get
            End Property
            Private Property pAllDay As String
            Public ReadOnly Property AllDay As String
                Get
                    Return pAllDay
                End Get
            End Property
            Private Property pSelectTime As String
            Public ReadOnly Property SelectTime As String
                Get
                    Return pSelectTime
                End Get
            End Property
            Private Property pStart As String
            Public ReadOnly Property Start As String
                Get
                    Return pStart
                End Get
            End Property
            ''' <summary>
            ''' EndT and Start are stored as given; no ordering between them is enforced here.
            ''' </summary>
            Private Property pEndT As String
            Public ReadOnly Property EndT As String
                Get
                    Return pEndT
                End Get
            End Property
            Private Property pPrint As String
            Public ReadOnly Property Print As String
                Get
                    Return pPrint
                End Get
            End Property

            ''' <summary>
            ''' Each string is copied one-to-one from the same-named member of
            ''' XMLClass.CashDrawerReport.
            ''' </summary>
            Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As DomainModel.Font, directory As String)
                pTitle = XMLClass.CashDrawerReport.Title
                pStation = XMLClass.CashDrawerReport.Station
                pSalesCode = XMLClass.CashDrawerReport.SalesCode
                pAllDay = XMLClass.CashDrawerReport.AllDay
                pSelectTime = XMLClass.CashDrawerReport.SelectTime
                pStart = XMLClass.CashDrawerReport.Start
                pEndT = XMLClass.CashDrawerReport.EndT
                pPrint = XMLClass.CashDrawerReport.Print
            End Sub
        End Class

        ''' <summary>
        ''' Property names carry a Label prefix that the XML members lack. For example,
        ''' LabelSalesCode reads ChangePassword.SalesCode and LabelConfirmPassword reads
        ''' ChangePassword.ConfirmPassword, so renaming either side means following this mapping.
        ''' </summary>
        Public Class cChangePassword
            Private Property pLabelSalesCode As String
            Public ReadOnly Property LabelSalesCode As String
                Get
                    Return pLabelSalesCode
                End Get
            End Property
            Private Property pLabelCurrentPassword As String
            Public ReadOnly Property LabelCurrentPassword As String
                Get
                    Return pLabelCurrentPassword
                End Get
            End Property
            Private Property pLabelNewPassword As String
            Public ReadOnly Property LabelNewPassword As String
                Get
                    Return pLabelNewPassword
                End Get
            End Property
            Private Property pLabelConfirmPassword As String
            Public ReadOnly Property LabelConfirmPassword As String
                Get
                    Return pLabelConfirmPassword
                End Get
            End Property
            Private Property pTitle As String
            Public ReadOnly Property Title As String
                Get
                    Return pTitle
                End Get
            End Property

            ''' <summary>
            ''' Only strings are read from XMLClass.ChangePassword; no cButton is built for this
            ''' section.
            ''' </summary>
            Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As DomainModel.Font, directory As String)

                pLabelSalesCode = XMLClass.ChangePassword.SalesCode
                pLabelCurrentPassword = XMLClass.ChangePassword.CurrentPassword
                pLabelNewPassword = XMLClass.ChangePassword.NewPassword
                pLabelConfirmPassword = XMLClass.ChangePassword.ConfirmPassword
                ' Title is assigned last, but each assignment is independent, so the order can
                ' change without effect.
                pTitle = XMLClass.ChangePassword.Title
            End Sub
        End Class

        Partial Public Class cCustomerAccountDetails
            ''' <summary>
            ''' Backing field for sFont, following the same read-only pattern as the other section
            ''' classes.
            ''' </summary>
            Private Property pFont As DomainModel.Font
            Public ReadOnly Property sFont As DomainModel.Font
                Get
                    Return pFont
                End Get
            End Property
            ''' <summary>
            ''' Hint is a single string exposed read-only through its public wrapper.
            ''' </summary>
            Private Property pHint As String
            Public ReadOnly Property Hint As String
                Get
                    Return pHint
                End Get
            End Property
            ''' <summary>
            ''' Search, PrintGrid and PrintStatement are publicly settable and stay Nothing until
            ''' something assigns them.
            ''' </summary>
            Public Property Search As cButton
            Public Property PrintGrid As cButton
            Public Property PrintStatement As cButton

        End Class

    End Class
End Namespace

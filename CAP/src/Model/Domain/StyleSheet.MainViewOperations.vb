' Turns the main view section of a deserialized XML stylesheet into domain button objects, grouped
' the way the XML groups them: remark buttons, tender buttons, cash denomination buttons and three
' sets of operation buttons. Each constructor reads one XML node per property and wraps it in a
' cButton with the shared font and a directory string, so every button one constructor builds gets
' the same font object and directory. cOperations hands one sub-node to each set's constructor.
' Data flows only from the XML model into these objects, and nothing here writes back to it.
Imports System.Xml.Serialization

Imports CAP.DomainModel

Namespace Model.Domain

    Partial Public Class StyleSheet
        Partial Public Class cMainView

            Partial Public Class cRemarks

                Public Property Remarks5 As cButton

                Public Property Remarks6 As cButton

                Public Property Remarks7 As cButton

                Public Property Remarks8 As cButton

                Public Property Remarks9 As cButton

                Public Property Accept As cButton

                Public Property Cancel As cButton

                Public Property Change As cButton

                Public Property Help As cButton

                ''' <summary>
                ''' XMLClass.MainView and its RemarksButtons node must be non-null, because each
                ''' assignment dereferences both. A child node that is Nothing is passed to cButton
                ''' as is. The font is kept in pFont and is also handed to each button. XMLClass is
                ''' ByRef, but the constructor never reassigns it, so the caller's reference stays
                ''' the same.
                ''' </summary>
                Public Sub New(ByRef XMLClass As PresentationModel.StyleSheet.XMLStyleSheet, oFont As CAP.DomainModel.Font, directory As String)
                    Me.pFont = oFont

                    ' Remark1 through Remark9 map one to one onto Remarks1 through Remarks9,
                    ' keeping the XML's numbering. The four action buttons follow after them.
                    Me.Remarks1 = New cButton(XMLClass.MainView.RemarksButtons.Remark1, directory, oFont)
                    Me.Remarks2 = New cButton(XMLClass.MainView.RemarksButtons.Remark2, directory, oFont)
                    Me.Remarks3 = New cButton(XMLClass.MainView.RemarksButtons.Remark3, directory, oFont)
                    Me.Remarks4 = New cButton(XMLClass.MainView.RemarksButtons.Remark4, directory, oFont)
                    Me.Remarks5 = New cButton(XMLClass.MainView.RemarksButtons.Remark5, directory, oFont)
                    Me.Remarks6 = New cButton(XMLClass.MainView.RemarksButtons.Remark6, directory, oFont)
                    Me.Remarks7 = New cButton(XMLClass.MainView.RemarksButtons.Remark7, directory, oFont)
                    Me.Remarks8 = New cButton(XMLClass.MainView.RemarksButtons.Remark8, directory, oFont)
                    Me.Remarks9 = New cButton(XMLClass.MainView.RemarksButtons.Remark9, directory, oFont)
                    Me.Accept = New cButton(XMLClass.MainView.RemarksButtons.Accept, directory, oFont)
                    Me.Cancel = New cButton(XMLClass.MainView.RemarksButtons.Cancel, directory, oFont)
                    Me.Change = New cButton(XMLClass.MainView.RemarksButtons.Change, directory, oFont)
                    Me.Help = New cButton(XMLClass.MainView.RemarksButtons.Help, directory, oFont)

                End Sub

            End Class

            ''' <summary>
            ''' Wraps the two tender buttons. Unlike cRemarks and cCashButtons, it receives the
            ''' tender node itself rather than the whole stylesheet, so the caller chooses which
            ''' cTender instance is used.
            ''' </summary>
            Public Class cTenderBtns
                Public Property all As cButton
                Public Property credit As cButton

                Public Sub New(ByRef var As PresentationModel.StyleSheet.XMLStyleSheet.cMainView.cTender, ByRef oFont As DomainModel.Font, directory As String)
                    all = New cButton(var.all, directory, oFont)
                    credit = New cButton(var.credit, directory, oFont)
                End Sub
            End Class

            Public Class cCashButtons

                Public Property One As cButton

                Public Property Five As cButton

                Public Property Ten As cButton

                Public Property Twenty As cButton

                Public Property Fifty As cButton

                Public Property Hundered As cButton

                Public Property ChangeButton As cButton

                ''' <summary>
                ''' Reads CashButtons from MainView. The six denomination properties copy their XML
                ''' member names exactly, including the spelling Hundered.
                ''' </summary>
                Public Sub New(ByRef XMLClass As PresentationModel.StyleSheet.XMLStyleSheet, ByRef oFont As DomainModel.Font, directory As String)
                    Me.One = New cButton(XMLClass.MainView.CashButtons.One, directory, oFont)
                    Me.Five = New cButton(XMLClass.MainView.CashButtons.Five, directory, oFont)
                    Me.Ten = New cButton(XMLClass.MainView.CashButtons.Ten, directory, oFont)
                    Me.Twenty = New cButton(XMLClass.MainView.CashButtons.Twenty, directory, oFont)
                    Me.Fifty = New cButton(XMLClass.MainView.CashButtons.Fifty, directory, oFont)
                    Me.Hundered = New cButton(XMLClass.MainView.CashButtons.Hundered, directory, oFont)
                    ' ChangeButton is filled from the CashBack node, so the property name and the
                    ' XML name differ here. Renaming either side means updating this mapping.
                    Me.ChangeButton = New cButton(XMLClass.MainView.CashButtons.CashBack, directory, oFont)
                End Sub
            End Class

            Partial Public Class cOperations

                Public Property Set1 As cSet1

                Public Property Set2 As cSet2

                Public Property Set3 As cSet3

                ''' <summary>
                ''' Each set constructor takes the font before the directory. That is the reverse of
                ''' cButton's argument order, so swap the arguments when copying a line between the
                ''' two kinds of call.
                ''' </summary>
                Public Sub New(ByRef XMLClass As PresentationModel.StyleSheet.XMLStyleSheet, ByRef oFont As DomainModel.Font, directory As String)
                    Me.Set1 = New cSet1(XMLClass.MainView.OperationsButtons.Set1, oFont, directory)
                    Me.Set2 = New cSet2(XMLClass.MainView.OperationsButtons.Set2, oFont, directory)
                    Me.Set3 = New cSet3(XMLClass.MainView.OperationsButtons.Set3, oFont, directory)
                End Sub

                ''' <summary>
                ''' Holds ten operation buttons built from the Set1 node of the operations section.
                ''' </summary>
                Public Class cSet1
                    Public Property InternalUse As cButton

                    Public Property PaidOut As cButton

                    Public Property DollarAmt As cButton

                    Public Property GiftCert As cButton

                    Public Property GiftCard As cButton

                    Public Property CashCheck As cButton

                    Public Property CashDrop As cButton

                    Public Property FoodStamp As cButton

                    Public Property CashDrawerReport As cButton

                    Public Property DrawerCount As cButton

                    ''' <summary>
                    ''' Each property is built from the same-named member of XMLSet. Adding a button
                    ''' therefore needs a matching member on cOperationsSet1 and a line here.
                    ''' </summary>
                    Public Sub New(ByRef XMLSet As PresentationModel.StyleSheet.XMLStyleSheet.cMainView.cOperations.cOperationsSet1, ByRef oFont As DomainModel.Font, directory As String)
                        Me.InternalUse = New cButton(XMLSet.InternalUse, directory, oFont)
                        Me.PaidOut = New cButton(XMLSet.PaidOut, directory, oFont)
                        DollarAmt = New cButton(XMLSet.DollarAmt, directory, oFont)
                        GiftCert = New cButton(XMLSet.GiftCert, directory, oFont)
                        GiftCard = New cButton(XMLSet.GiftCard, directory, oFont)
                        GiftCard = New cButton(XMLSet.GiftCard, directory, oFont)
                        CashCheck = New cButton(XMLSet.CashCheck, directory, oFont)
                        CashDrop = New cButton(XMLSet.CashDrop, directory, oFont)
                        FoodStamp = New cButton(XMLSet.FoodStamp, directory, oFont)
                        CashDrawerReport = New cButton(XMLSet.CashDrawerReport, directory, oFont)
                        DrawerCount = New cButton(XMLSet.DrawerCount, directory, oFont)
                    End Sub
                End Class

                ''' <summary>
                ''' Holds eight buttons from the Set2 node, mapped by identical names in the same
                ''' way as cSet1.
                ''' </summary>
                Public Class cSet2
                    Public Property ShipTo As cButton

                    Public Property FindTrans As cButton

                    Public Property Suspend As cButton

                    Public Property FindSusp As cButton

                    Public Property OnlineOrder As cButton

                    Public Property FindRecurringInv As cButton

                    Public Property Layaway As cButton

                    Public Property WorkOrder As cButton

                    ''' <summary>
                    ''' As in cSet1, the ByRef parameters are only read, and every button shares the
                    ''' single oFont instance passed in.
                    ''' </summary>
                    Public Sub New(ByRef XMLSet As PresentationModel.StyleSheet.XMLStyleSheet.cMainView.cOperations.cOperationsSet2, ByRef oFont As DomainModel.Font, directory As String)
                        ShipTo = New cButton(XMLSet.ShipTo, directory, oFont)
                        FindTrans = New cButton(XMLSet.FindTrans, directory, oFont)
                        Suspend = New cButton(XMLSet.Suspend, directory, oFont)
                        FindSusp = New cButton(XMLSet.FindSusp, directory, oFont)
                        OnlineOrder = New cButton(XMLSet.OnlineOrder, directory, oFont)
                        FindRecurringInv = New cButton(XMLSet.FindRecurringInv, directory, oFont)
                        Layaway = New cButton(XMLSet.Layaway, directory, oFont)
                        WorkOrder = New cButton(XMLSet.WorkOrder, directory, oFont)
                    End Sub
                End Class

                Partial Public Class cSet3
                    ''' <summary>
                    ''' Declares six button properties for the third operations set. cOperations
                    ''' builds it with the Set3 node, the font and the directory, in that order.
                    ''' </summary>
                    Public Property Quote As cButton

                    Public Property PickList As cButton

                    Public Property Fintech As cButton

                    Public Property ROA As cButton

                    Public Property Calendar As cButton

                    Public Property Config As cButton
                End Class

            End Class

        End Class
    End Class
End Namespace

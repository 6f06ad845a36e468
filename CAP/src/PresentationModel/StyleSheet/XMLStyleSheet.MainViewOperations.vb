' Maps the main view's button styling out of a single XML style document into nested groups of
' ButtonTemplate objects: remarks, cash amounts, hotkeys, quick links, tender and three operation
' sets. Each group constructor receives the document, the path of its own node and a directory,
' and builds each template from a child path formed by appending "/Name" to that path, so a level
' of X yields X/Accept, X/one and so on. cOperations passes "/set1", "/set2" and "/set3" down to
' its sub-groups, giving paths two levels deep. Only cHotkeys and cQuickOrLink keep the document
' and level after construction, which lets their UpdateXML methods write current templates back to
' the same nodes they were read from.
Namespace PresentationModel.StyleSheet
Partial Public Class XMLStyleSheet

#Region "  MainView  "

    Partial Public Class cMainView
        Partial Public Class cRemarks
            ''' <summary>
            ''' Builds one template per remark slot and per dialog action, all read from direct
            ''' children of XMLLevel; the same document and directory are passed unchanged to every
            ''' template.
            ''' </summary>
            Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)
                Dim tmp As String
                tmp = XMLLevel + "/Remark1"
                Remark1 = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Remark2"
                Remark2 = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Remark3"
                Remark3 = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Remark4"
                Remark4 = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Remark5"
                Remark5 = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Remark6"
                Remark6 = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Remark7"
                Remark7 = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Remark8"
                Remark8 = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Remark9"
                Remark9 = New ButtonTemplate(FullXML, tmp, Directory)

                ' Accept, Cancel, Change and Help are siblings of the Remark nodes under the same
                ' level, not nested beneath them, so their element names share one namespace with
                ' Remark1 to Remark9.
                tmp = XMLLevel + "/Accept"
                Accept = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Cancel"
                Cancel = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Change"
                Change = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Help"
                Help = New ButtonTemplate(FullXML, tmp, Directory)
            End Sub
        End Class

        ''' <summary>
        ''' Holds the templates for the cash denomination buttons plus cash back; it keeps no
        ''' reference to the document, so unlike cHotkeys it has no way to write changes back.
        ''' </summary>
        Class cCash
            Public Property One As ButtonTemplate
            Public Property Five As ButtonTemplate
            Public Property Ten As ButtonTemplate
            Public Property Twenty As ButtonTemplate
            Public Property Fifty As ButtonTemplate
            Public Property Hundered As ButtonTemplate

            Public Property CashBack As ButtonTemplate

            Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)
                Dim tmp As String

                ' These child element names are all lowercase, while most other groups in this
                ' file use capitalised names; XML element names are case sensitive, so the style
                ' document must match each spelling exactly.
                tmp = XMLLevel + "/one"
                One = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/five"
                Five = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/ten"
                Ten = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/twenty"
                Twenty = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/fifty"
                Fifty = New ButtonTemplate(FullXML, tmp, Directory)

                ' The property is spelled Hundered but the element read is "hundred"; renaming
                ' either side alone changes which node or member is used.
                tmp = XMLLevel + "/hundred"
                Hundered = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/cashback"
                CashBack = New ButtonTemplate(FullXML, tmp, Directory)


            End Sub
        End Class

        ''' <summary>
        ''' Holds the navigation hotkey templates and, unlike most groups, remembers where they came
        ''' from so UpdateXML can store edits back into the document.
        ''' </summary>
        Class cHotkeys
            Public Property All As ButtonTemplate
            Public Property First As ButtonTemplate
            Public Property NextB As ButtonTemplate
            Public Property Prev As ButtonTemplate
            Public Property Last As ButtonTemplate
            ''' <summary>
            ''' Refers to the same XmlDocument object the constructor was given, so writes made
            ''' through UpdateXML land in the caller's document rather than in a copy.
            ''' </summary>
            Dim XML As Xml.XmlDocument
            ''' <summary>
            ''' The base path of this group; UpdateXML appends the same suffixes the constructor
            ''' used, so both must change together or writes will target different nodes than reads.
            ''' </summary>
            Dim Level As String
            Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)
                Dim tmp As String
                XML = FullXML
                Level = XMLLevel
                tmp = XMLLevel + "/all"
                All = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/First"
                First = New ButtonTemplate(FullXML, tmp, Directory)

                ' The property is NextB but the node is "/Next"; UpdateXML pairs the two the same
                ' way.
                tmp = XMLLevel + "/Next"
                NextB = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Prev"
                Prev = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/Last"
                Last = New ButtonTemplate(FullXML, tmp, Directory)
            End Sub

            ''' <summary>
            ''' Writes each current template back under its original path in the order all, First,
            ''' Next, Prev, Last; because it reads the properties at call time, a template replaced
            ''' after construction is the one written.
            ''' </summary>
            Sub UpdateXML()
                ' XML is assigned only in the constructor, so this is Nothing only when the
                ' constructor was given no document; in that case nothing is written.
                If XML IsNot Nothing Then
                    UpdateButton(XML, Level + "/all", All)
                    UpdateButton(XML, Level + "/First", First)
                    UpdateButton(XML, Level + "/Next", NextB)
                    UpdateButton(XML, Level + "/Prev", Prev)
                    UpdateButton(XML, Level + "/Last", Last)
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Holds four quick or link button templates read from children "/a" to "/d", and keeps the
        ''' document and level so UpdateXML can write them back.
        ''' </summary>
        Class cQuickOrLink
            Public Property a As ButtonTemplate
            Public Property b As ButtonTemplate
            Public Property c As ButtonTemplate
            Public Property d As ButtonTemplate

            Dim XML As Xml.XmlDocument
            Dim Level As String
            Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)
                Dim tmp As String
                XML = FullXML
                Level = XMLLevel
                tmp = XMLLevel + "/a"
                a = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/b"
                b = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/c"
                c = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/d"
                d = New ButtonTemplate(FullXML, tmp, Directory)
            End Sub

            ''' <summary>
            ''' Uses the same four suffixes as the constructor, in the same order, so each template
            ''' returns to the node it came from.
            ''' </summary>
            Sub UpdateXML()
                If XML IsNot Nothing Then
                    UpdateButton(XML, Level + "/a", a)
                    UpdateButton(XML, Level + "/b", b)
                    UpdateButton(XML, Level + "/c", c)
                    UpdateButton(XML, Level + "/d", d)
                End If
            End Sub
        End Class
        ''' <summary>
        ''' Reads the tender buttons from "/all" and "/credit"; it stores neither document nor
        ''' level, so it has no write-back step.
        ''' </summary>
        Class cTender

            Public Property all As ButtonTemplate
            Public Property credit As ButtonTemplate
            Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)
                Dim tmp As String
                tmp = XMLLevel + "/all"
                all = New ButtonTemplate(FullXML, tmp, Directory)

                tmp = XMLLevel + "/credit"
                credit = New ButtonTemplate(FullXML, tmp, Directory)
            End Sub
        End Class
        Partial Class cOperations

            Public Property Set1 As cOperationsSet1

            Public Property Set2 As cOperationsSet2


            Public Property Set3 As cOperationsSet3
            ''' <summary>
            ''' Creates the three operation sets in order, each rooted one level deeper under
            ''' lowercase "set1", "set2" and "set3", so a level of X gives button paths such as
            ''' X/set2/Suspend.
            ''' </summary>
            Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)
                Dim tmp As String

                tmp = XMLLevel + "/set1"
                Set1 = New cOperationsSet1(FullXML, tmp, Directory)

                tmp = XMLLevel + "/set2"
                Set2 = New cOperationsSet2(FullXML, tmp, Directory)

                tmp = XMLLevel + "/set3"
                Set3 = New cOperationsSet3(FullXML, tmp, Directory)
            End Sub

            ''' <summary>
            ''' Reads six templates for the third operation set from capitalised child names
            ''' directly under the set3 node.
            ''' </summary>
            Class cOperationsSet3

                Public Property Quote As ButtonTemplate


                Public Property PickList As ButtonTemplate


                Public Property Fintech As ButtonTemplate


                Public Property ROA As ButtonTemplate


                Public Property Calendar As ButtonTemplate


                Public Property Config As ButtonTemplate
                Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)
                    Dim tmp As String

                    tmp = XMLLevel + "/Quote"
                    Quote = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/PickList"
                    PickList = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/Fintech"
                    Fintech = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/ROA"
                    ROA = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/Calendar"
                    Calendar = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/Config"
                    Config = New ButtonTemplate(FullXML, tmp, Directory)
                End Sub
            End Class
            ''' <summary>
            ''' Reads eight templates for the second operation set; each property name matches its
            ''' element name exactly, including case.
            ''' </summary>
            Class cOperationsSet2

                Public Property ShipTo As ButtonTemplate


                Public Property FindTrans As ButtonTemplate


                Public Property Suspend As ButtonTemplate


                Public Property FindSusp As ButtonTemplate


                Public Property OnlineOrder As ButtonTemplate


                Public Property FindRecurringInv As ButtonTemplate


                Public Property Layaway As ButtonTemplate


                Public Property WorkOrder As ButtonTemplate
                Sub New(ByRef FullXML As Xml.XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)
                    Dim tmp As String

                    tmp = XMLLevel + "/ShipTo"
                    ShipTo = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/FindTrans"
                    FindTrans = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/Suspend"
                    Suspend = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/FindSusp"
                    FindSusp = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/OnlineOrder"
                    OnlineOrder = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/FindRecurringInv"
                    FindRecurringInv = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/Layaway"
                    Layaway = New ButtonTemplate(FullXML, tmp, Directory)

                    tmp = XMLLevel + "/WorkOrder"
                    WorkOrder = New ButtonTemplate(FullXML, tmp, Directory)
                End Sub
            End Class
            Partial Class cOperationsSet1

                ''' <summary>
                ''' These seven properties are the button templates of the first operation set,
                ''' which cOperations creates from the "/set1" child of its level.
                ''' </summary>
                Public Property InternalUse As ButtonTemplate


                Public Property PaidOut As ButtonTemplate


                Public Property DollarAmt As ButtonTemplate


                Public Property GiftCert As ButtonTemplate


                Public Property GiftCard As ButtonTemplate


                Public Property CashCheck As ButtonTemplate


                Public Property CashDrop As ButtonTemplate
            End Class
        End Class
    End Class

#End Region

End Class
End Namespace

' Holds the data-grid styling taken from a parsed XML style sheet as a set of read-only domain
' objects. The cDGV constructor passes the XML model to one constructor per section: common grid
' settings, default cells, alternating rows, rows, row headers and column headers. Only the common
' section also receives the font and the directory. Each section class copies its values once into
' private properties and exposes them through ReadOnly getters, so nothing here changes them after
' construction. The list-valued getters return the stored list itself, so callers can still alter
' that list's contents.
Imports CAP.DomainModel.Extentions
Imports System.Drawing
Imports System.IO

Namespace Model.Domain
Partial Public Class StyleSheet
    Partial Public Class cDGV

        ''' <summary>
        ''' Grid-wide settings that are not tied to a cell style. This is the only section that
        ''' carries the font and the resolved background picture path.
        ''' </summary>
        Property Common As cCommon
        ''' <summary>
        ''' Cell style read from the XML DefaultCellStyle section. Like the other style sections, it
        ''' holds colours as integer lists plus alignment, wrap and padding values.
        ''' </summary>
        Property DefaultCellStyle As cDefaultCellStyle
        Property AltRowDefCellStyle As cAltRowDefCellStyle
        Property RowDefCellStyle As cRowDefCellStyle
        Property RowHeadDefCellStyle As cRowHeadDefCellStyle
        Property ColHeadDefCellStyle As cColHeadDefCellStyle

        ''' <summary>
        ''' Builds every section from the same XML model. The sections read separate parts of
        ''' XMLClass.DGV, so the order of these calls does not matter. Font and directory go only to
        ''' cCommon, because no other section uses them. None of the constructors here assign to
        ''' XMLClass, so passing it ByRef leaves the caller's variable unchanged.
        ''' </summary>
        Sub New(ByRef XMLClass As PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            Me.Common = New cCommon(XMLClass, oFont, directory)
            Me.DefaultCellStyle = New cDefaultCellStyle(XMLClass)
            Me.AltRowDefCellStyle = New cAltRowDefCellStyle(XMLClass)
            Me.RowDefCellStyle = New cRowDefCellStyle(XMLClass)
            Me.RowHeadDefCellStyle = New cRowHeadDefCellStyle(XMLClass)
            Me.ColHeadDefCellStyle = New cColHeadDefCellStyle(XMLClass)
        End Sub

        ''' <summary>
        ''' Style for alternating rows, copied from XMLClass.DGV.AltRowDefCellStyle. Its members
        ''' have the same shape as the other cell-style classes, but the values come from a
        ''' different XML section.
        ''' </summary>
        Public Class cAltRowDefCellStyle

            ''' <summary>
            ''' This empty list only lasts until the constructor runs. The constructor replaces it
            ''' with whatever the XML section holds, including Nothing, so the initializer is not a
            ''' fallback.
            ''' </summary>
            Private Property pBackColor As List(Of Integer) = New List(Of Integer)
            ''' <summary>
            ''' ReadOnly only stops the property from being reassigned. The list returned is the
            ''' stored one, so Add or Clear by a caller changes what every later reader sees.
            ''' </summary>
            Public ReadOnly Property BackColor As List(Of Integer)
                Get
                    Return pBackColor
                End Get
            End Property

            Private Property pSelectionBackColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property SelectionBackColor As List(Of Integer)
                Get
                    Return pSelectionBackColor
                End Get
            End Property
            Private Property pForeColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property ForeColor As List(Of Integer)
                Get
                    Return pForeColor
                End Get
            End Property
            Private Property pForeSelectColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property ForeSelectColor As List(Of Integer)
                Get
                    Return pForeSelectColor
                End Get
            End Property

            ''' <summary>
            ''' Kept as a raw integer exactly as the XML section gives it. No range check or
            ''' conversion happens here, so any value passes through unchanged.
            ''' </summary>
            Private Property pAllignment As Integer
            Public ReadOnly Property Allignment As Integer
                Get
                    Return pAllignment
                End Get
            End Property
            Private Property pWrapStyle As Boolean
            Public ReadOnly Property WrapStyle As Boolean
                Get
                    Return pWrapStyle
                End Get
            End Property
            ''' <summary>
            ''' Padding is kept as an integer list in the same form as the XML section, with no
            ''' check on how many entries it has.
            ''' </summary>
            Private Property pPadding As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property Padding As List(Of Integer)
                Get
                    Return pPadding
                End Get
            End Property

            ''' <summary>
            ''' Copies the seven alternating-row values one by one. A value added to the XML section
            ''' needs its own private property, getter and assignment here, or it is silently left
            ''' out.
            ''' </summary>
            Sub New(ByRef XMLClass As PresentationModel.StyleSheet.XMLStyleSheet)
                Me.pBackColor = XMLClass.DGV.AltRowDefCellStyle.BackColor
                Me.pSelectionBackColor = XMLClass.DGV.AltRowDefCellStyle.SelectionBackColor
                Me.pForeColor = XMLClass.DGV.AltRowDefCellStyle.ForeColor
                Me.pForeSelectColor = XMLClass.DGV.AltRowDefCellStyle.ForeSelectColor
                Me.pAllignment = XMLClass.DGV.AltRowDefCellStyle.Allignment
                Me.pWrapStyle = XMLClass.DGV.AltRowDefCellStyle.WrapStyle
                Me.pPadding = XMLClass.DGV.AltRowDefCellStyle.Padding
            End Sub
        End Class
        ''' <summary>
        ''' Style for column header cells, copied from XMLClass.DGV.ColHeadDefCellStyle. Its members
        ''' match the other cell-style classes field for field.
        ''' </summary>
        Public Class cColHeadDefCellStyle
            Private Property pBackColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property BackColor As List(Of Integer)
                Get
                    Return pBackColor
                End Get
            End Property

            Private Property pSelectionBackColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property SelectionBackColor As List(Of Integer)
                Get
                    Return pSelectionBackColor
                End Get
            End Property
            Private Property pForeColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property ForeColor As List(Of Integer)
                Get
                    Return pForeColor
                End Get
            End Property
            Private Property pForeSelectColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property ForeSelectColor As List(Of Integer)
                Get
                    Return pForeSelectColor
                End Get
            End Property

            Private Property pAllignment As Integer
            Public ReadOnly Property Allignment As Integer
                Get
                    Return pAllignment
                End Get
            End Property
            Private Property pWrapStyle As Boolean
            Public ReadOnly Property WrapStyle As Boolean
                Get
                    Return pWrapStyle
                End Get
            End Property
            Private Property pPadding As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property Padding As List(Of Integer)
                Get
                    Return pPadding
                End Get
            End Property

            ''' <summary>
            ''' Same copy pattern as the alternating-row constructor, but it reads the
            ''' ColHeadDefCellStyle section.
            ''' </summary>
            Sub New(ByRef XMLClass As PresentationModel.StyleSheet.XMLStyleSheet)
                Me.pBackColor = XMLClass.DGV.ColHeadDefCellStyle.BackColor
                Me.pSelectionBackColor = XMLClass.DGV.ColHeadDefCellStyle.SelectionBackColor
                Me.pForeColor = XMLClass.DGV.ColHeadDefCellStyle.ForeColor
                Me.pForeSelectColor = XMLClass.DGV.ColHeadDefCellStyle.ForeSelectColor
                Me.pAllignment = XMLClass.DGV.ColHeadDefCellStyle.Allignment
                Me.pWrapStyle = XMLClass.DGV.ColHeadDefCellStyle.WrapStyle
                Me.pPadding = XMLClass.DGV.ColHeadDefCellStyle.Padding
            End Sub
        End Class
        ''' <summary>
        ''' Common grid options: the font, the background picture path, transparency and
        ''' double-buffer flags, the border style codes, row header visibility, grid colour and
        ''' column header texts.
        ''' </summary>
        Public Class cCommon

            ''' <summary>
            ''' The new Font made here is replaced in the constructor by the oFont argument, so the
            ''' font always comes from the caller and never from the XML model.
            ''' </summary>
            Private Property pFont As New DomainModel.Font
            Public ReadOnly Property cFont As DomainModel.Font
                Get
                    Return pFont
                End Get
            End Property
            Private Property pBackgroundPicture As String
            Public ReadOnly Property BackgroundPicture As String
                Get
                    Return pBackgroundPicture
                End Get
            End Property
            Private Property pCellHeadTransparent As Boolean
            Public ReadOnly Property CellHeadTransparent As Boolean
                Get
                    Return pCellHeadTransparent
                End Get
            End Property
            Private Property pDoubleBuffer As Boolean
            Public ReadOnly Property DoubleBuffer As Boolean
                Get
                    Return pDoubleBuffer
                End Get
            End Property
            ''' <summary>
            ''' All four border style values are plain integers taken from the XML section without
            ''' any mapping or validation.
            ''' </summary>
            Private Property pBorderStyle As Integer
            Public ReadOnly Property BorderStyle As Integer
                Get
                    Return pBorderStyle
                End Get
            End Property
            Private Property pCellBorderStyle As Integer
            Public ReadOnly Property CellBorderStyle As Integer
                Get
                    Return pCellBorderStyle
                End Get
            End Property
            Private Property pColHeadBorderStyle As Integer
            Public ReadOnly Property ColHeadBorderStyle As Integer
                Get
                    Return pColHeadBorderStyle
                End Get
            End Property
            Private Property pRowHeadBorderStyle As Integer
            Public ReadOnly Property RowHeadBorderStyle As Integer
                Get
                    Return pRowHeadBorderStyle
                End Get
            End Property
            Private Property pRowHeadVisible As Boolean
            Public ReadOnly Property RowHeadVisible As Boolean
                Get
                    Return pRowHeadVisible
                End Get
            End Property

            ''' <summary>
            ''' Like the other colour lists, this starts empty but holds whatever the XML GridColor
            ''' value is once the constructor has run.
            ''' </summary>
            Private Property pGridColor As New List(Of Integer)
            Public ReadOnly Property GridColor As List(Of Integer)
                Get
                    Return pGridColor
                End Get
            End Property

            ''' <summary>
            ''' Unlike the colour lists, this has no initializer, so it is Nothing if read before
            ''' the constructor assigns it.
            ''' </summary>
            Private Property pColHeadText As List(Of String)
            Public ReadOnly Property ColHeadText As List(Of String)
                Get
                    Return pColHeadText
                End Get
            End Property

            ''' <summary>
            ''' Copies the common values and resolves the picture path. Every other value comes
            ''' straight from XMLClass.DGV.Common.
            ''' </summary>
            Sub New(ByRef XMLClass As PresentationModel.StyleSheet.XMLStyleSheet, oFont As DomainModel.Font, directory As String)
                Me.pFont = oFont
                ' Plain string concatenation with no separator added, so the directory must end
                ' with one. For example, "C:\Styles\" and "bg.png" give "C:\Styles\bg.png", while
                ' "C:\Styles" gives "C:\Stylesbg.png". If the XML value is Nothing, VB's & treats
                ' it as empty and the result is the directory alone.
                Me.pBackgroundPicture = directory & XMLClass.DGV.Common.BackgroundPicture
                Me.pCellHeadTransparent = XMLClass.DGV.Common.CellHeadTransparent
                Me.pDoubleBuffer = XMLClass.DGV.Common.DoubleBuffer
                Me.pBorderStyle = XMLClass.DGV.Common.BorderStyle
                Me.pCellBorderStyle = XMLClass.DGV.Common.CellBorderStyle
                Me.pColHeadBorderStyle = XMLClass.DGV.Common.ColHeadBorderStyle
                Me.pRowHeadBorderStyle = XMLClass.DGV.Common.RowHeadBorderStyle
                Me.pRowHeadVisible = XMLClass.DGV.Common.RowHeadVisible
                Me.pGridColor = XMLClass.DGV.Common.GridColor
                Me.pColHeadText = XMLClass.DGV.Common.ColHeadText
            End Sub
        End Class
        ''' <summary>
        ''' Base cell style, copied from XMLClass.DGV.DefaultCellStyle, with the same seven members
        ''' as the other cell-style classes.
        ''' </summary>
        Public Class cDefaultCellStyle
            Private Property pBackColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property BackColor As List(Of Integer)
                Get
                    Return pBackColor
                End Get
            End Property

            Private Property pSelectionBackColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property SelectionBackColor As List(Of Integer)
                Get
                    Return pSelectionBackColor
                End Get
            End Property
            Private Property pForeColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property ForeColor As List(Of Integer)
                Get
                    Return pForeColor
                End Get
            End Property
            Private Property pForeSelectColor As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property ForeSelectColor As List(Of Integer)
                Get
                    Return pForeSelectColor
                End Get
            End Property

            Private Property pAllignment As Integer
            Public ReadOnly Property Allignment As Integer
                Get
                    Return pAllignment
                End Get
            End Property
            Private Property pWrapStyle As Boolean
            Public ReadOnly Property WrapStyle As Boolean
                Get
                    Return pWrapStyle
                End Get
            End Property
            Private Property pPadding As List(Of Integer) = New List(Of Integer)
            Public ReadOnly Property Padding As List(Of Integer)
                Get
                    Return pPadding
                End Get
            End Property

            ''' <summary>
            ''' Same field-by-field copy as the other style constructors, reading the
            ''' DefaultCellStyle section.
            ''' </summary>
            Sub New(ByRef XMLClass As PresentationModel.StyleSheet.XMLStyleSheet)
                Me.pBackColor = XMLClass.DGV.DefaultCellStyle.BackColor
                Me.pSelectionBackColor = XMLClass.DGV.DefaultCellStyle.SelectionBackColor
                Me.pForeColor = XMLClass.DGV.DefaultCellStyle.ForeColor
                Me.pForeSelectColor = XMLClass.DGV.DefaultCellStyle.ForeSelectColor
                Me.pAllignment = XMLClass.DGV.DefaultCellStyle.Allignment
                Me.pWrapStyle = XMLClass.DGV.DefaultCellStyle.WrapStyle
                Me.pPadding = XMLClass.DGV.DefaultCellStyle.Padding
            End Sub
        End Class
        Partial Public Class cRowDefCellStyle
            ''' <summary>
            ''' These lists have no initializer, unlike the other style classes, so they stay
            ''' Nothing until assigned. Code that reads them must allow for Nothing.
            ''' </summary>
            Private Property pBackColor As List(Of Integer)
            Public ReadOnly Property BackColor As List(Of Integer)
                Get
                    Return pBackColor
                End Get
            End Property

            Private Property pSelectionBackColor As List(Of Integer)
            Public ReadOnly Property SelectionBackColor As List(Of Integer)
                Get
                    Return pSelectionBackColor
                End Get
            End Property
            Private Property pForeColor As List(Of Integer)

            Public ReadOnly Property ForeColor As List(Of Integer)
                Get
                    Return pForeColor
                End Get
            End Property
            Private Property pForeSelectColor As List(Of Integer)
            Public ReadOnly Property ForeSelectColor As List(Of Integer)
                Get
                    Return pForeSelectColor
                End Get
            End Property

            ''' <summary>
            ''' Integer and Boolean storage here defaults to 0 and False until assigned.
            ''' </summary>
            Private Property pAllignment As Integer
            Public ReadOnly Property Allignment As Integer
                Get
                    Return pAllignment
                End Get
            End Property
            Private Property pWrapStyle As Boolean
            Public ReadOnly Property WrapStyle As Boolean
                Get
                    Return pWrapStyle
                End Get
            End Property
            Private Property pPadding As List(Of Integer)
            Public ReadOnly Property Padding As List(Of Integer)
                Get
                    Return pPadding
                End Get
            End Property
        End Class

    End Class

End Class
End Namespace

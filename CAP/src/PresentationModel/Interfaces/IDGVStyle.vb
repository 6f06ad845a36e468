' Grid styling contract made up only of setters. A presenter pushes the background, border styles,
' grid color, header visibility, double buffering and header column texts. It then sets five cell
' style groups: default cells, alternating rows, rows, row headers and column headers. Each group
' repeats the same eight settings: back color, selection back color, fore color, selected fore
' color, font, alignment, padding and wrap. Nothing can be read back, so the view must apply or
' keep each value when it is set.
Namespace PresentationModel.Interfaces
Public Interface IDGVStyle


    ''' <summary>
    ''' Background is a string, while every other color here is an integer list.
    ''' </summary>
    WriteOnly Property Background() As String

    WriteOnly Property CellHeadTransparent() As Boolean
    ''' <summary>
    ''' Border and alignment styles arrive as plain integers with no enumeration, so the meaning of
    ''' each value is fixed by the implementing view.
    ''' </summary>
    WriteOnly Property BorderStyle() As Integer

    WriteOnly Property CellBorderStyle() As Integer

    WriteOnly Property ColHeadBorderStyle() As Integer

    ''' <summary>
    ''' GridColor and all style colors are integer lists rather than a color type, and this
    ''' interface does not fix how many entries each one needs.
    ''' </summary>
    WriteOnly Property GridColor() As List(Of Integer)
    WriteOnly Property RowHeadBorderStyle() As Integer

    WriteOnly Property RowHeadVisible() As Boolean

    WriteOnly Property DoubleBuffer() As Boolean

    WriteOnly Property DefaultCellStyleBackColor() As List(Of Integer)

    WriteOnly Property DefaultCellStyleSelectionBackColor() As List(Of Integer)

    WriteOnly Property DefaultCellStyleForeColor() As List(Of Integer)

    WriteOnly Property DefaultCellStyleForeSelectColor() As List(Of Integer)

    WriteOnly Property DefaultCellStyleFont() As DomainModel.Font

    WriteOnly Property DefaultCellStyleAllignment() As Integer

    ''' <summary>
    ''' Padding is also an integer list, not a padding structure.
    ''' </summary>
    WriteOnly Property DefaultCellStylePadding() As List(Of Integer)

    WriteOnly Property DefaultCellStyleWrapStyle() As Boolean

    WriteOnly Property AltRowDefCellStyleBackColor() As List(Of Integer)

    WriteOnly Property AltRowDefCellStyleSelectionBackColor() As List(Of Integer)

    WriteOnly Property AltRowDefCellStyleForeColor() As List(Of Integer)

    WriteOnly Property AltRowDefCellStyleForeSelectColor() As List(Of Integer)

    WriteOnly Property AltRowDefCellStyleFont() As DomainModel.Font

    WriteOnly Property AltRowDefCellStyleAllignment() As Integer

    WriteOnly Property AltRowDefCellStylePadding() As List(Of Integer)

    WriteOnly Property AltRowDefCellStyleWrapStyle() As Boolean

    WriteOnly Property RowDefCellStyleBackColor() As List(Of Integer)

    WriteOnly Property RowDefCellStyleSelectionBackColor() As List(Of Integer)

    WriteOnly Property RowDefCellStyleForeColor() As List(Of Integer)

    WriteOnly Property RowDefCellStyleForeSelectColor() As List(Of Integer)

    WriteOnly Property RowDefCellStyleFont() As DomainModel.Font

    WriteOnly Property RowDefCellStyleAllignment() As Integer

    WriteOnly Property RowDefCellStylePadding() As List(Of Integer)

    WriteOnly Property RowDefCellStyleWrapStyle() As Boolean


    WriteOnly Property RowHeadDefCellStyleBackColor() As List(Of Integer)

    WriteOnly Property RowHeadDefCellStyleSelectionBackColor() As List(Of Integer)

    WriteOnly Property RowHeadDefCellStyleForeColor() As List(Of Integer)

    WriteOnly Property RowHeadDefCellStyleForeSelectColor() As List(Of Integer)

    WriteOnly Property RowHeadDefCellStyleFont() As DomainModel.Font

    WriteOnly Property RowHeadDefCellStyleAllignment() As Integer

    WriteOnly Property RowHeadDefCellStylePadding() As List(Of Integer)

    WriteOnly Property RowHeadDefCellStyleWrapStyle() As Boolean

    WriteOnly Property ColHeadDefCellStyleBackColor() As List(Of Integer)

    WriteOnly Property ColHeadDefCellStyleSelectionBackColor() As List(Of Integer)

    WriteOnly Property ColHeadDefCellStyleForeColor() As List(Of Integer)

    WriteOnly Property ColHeadDefCellStyleForeSelectColor() As List(Of Integer)

    WriteOnly Property ColHeadDefCellStyleFont() As DomainModel.Font

    WriteOnly Property ColHeadDefCellStyleAllignment() As Integer

    WriteOnly Property ColHeadDefCellStylePadding() As List(Of Integer)

    WriteOnly Property ColHeadDefCellStyleWrapStyle() As Boolean


    ''' <summary>
    ''' HeaderColumnText sets the grid's column header texts as a list of strings.
    ''' </summary>
    WriteOnly Property HeaderColumnText As List(Of String)

End Interface
End Namespace

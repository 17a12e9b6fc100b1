''' <summary>
''' A ComboBox whose list shows each row of SourceDataTable as the columns named in
''' SourceDataString (ColumnNum of them), at the widths given in ColumnWidth ("80;200").
''' </summary>
Public Class TVMultiColumnComboBox
    Inherits ComboBox

    Private m_Table As DataTable
    Public ColumnNum As Integer
    Public ColumnWidth As String = ""
    Public SourceDataString() As String

    Public Sub New()
        DrawMode = DrawMode.OwnerDrawFixed
    End Sub

    Public Property SourceDataTable() As DataTable
        Get
            Return m_Table
        End Get
        Set(ByVal value As DataTable)
            m_Table = value
            Items.Clear()
            DisplayMember = SourceDataString(0)
            For Each r As DataRowView In value.DefaultView
                Items.Add(r)
            Next
            DropDownWidth = Math.Max(Width, Widths.Sum())
        End Set
    End Property

    ''' <summary>
    ''' The width of each shown column; a column without a width in ColumnWidth gets 100.
    ''' </summary>
    Private Function Widths() As Integer()
        Dim w() As String = ColumnWidth.Split(";"c, ","c)
        Dim result(ColumnNum - 1) As Integer
        For i As Integer = 0 To ColumnNum - 1
            result(i) = If(i < w.Length AndAlso IsNumeric(w(i)), CInt(w(i)), 100)
        Next
        Return result
    End Function

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        If e.Index >= 0 Then
            Dim r As DataRowView = CType(Items(e.Index), DataRowView)
            Dim w() As Integer = Widths()
            Dim x As Integer = e.Bounds.Left
            Using b As New SolidBrush(e.ForeColor)
                For i As Integer = 0 To ColumnNum - 1
                    e.Graphics.DrawString(CStr(If(IsDBNull(r(SourceDataString(i))), "", r(SourceDataString(i)))), e.Font, b, New RectangleF(x, e.Bounds.Top, w(i), e.Bounds.Height))
                    x += w(i)
                Next
            End Using
        End If
        e.DrawFocusRectangle()
        MyBase.OnDrawItem(e)
    End Sub

End Class

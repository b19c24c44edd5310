''' <summary>
''' Builds a plain-text table of string rows whose column widths default to 20 for columns 0 to 9.
''' AddRow grows the jagged array with ReDim Preserve at index count and then increments count, and
''' row 0 acts as the header. Each row formatter starts with three spaces, pads every cell to its
''' column's width and joins the cells with " |  ", while fnRowToStr reads exactly seven cells. The
''' header methods and ToString add an optional units line and a dash rule of width+1 dashes per
''' column plus four between columns, ending lines with vbCr, so a row must be added first.
''' </summary>
Public Class resultTable
    ' Declare Local Variables
    Private myTable(0)() As String
    Private unit() As String
    Private CellWidth(10) As Integer
    Private count As String

    Public Sub New()
        Dim c As Integer
        For c = 0 To 9
            CellWidth(c) = 20
        Next
        count = 0 ' Keep track of the number of rows we currently have added to the table
    End Sub
    Public Sub AddRow(ByVal SArray() As String)
        ReDim Preserve myTable(count)
        myTable(count) = SArray ' Adding the array passed to subroutine to the last location of our multidimensional array
        count = count + 1 ' Increase count everytime we add a row to keep track
    End Sub
    Public Sub SetCellWidth(ByVal c As Integer, w As Integer)
        CellWidth(c) = w
    End Sub
    Public Function fnRowToStr(ByVal row As Integer) As String
        Dim s As String = "   "
        Dim rw() As String = myTable(row)
        Dim i As Integer
        For i = 0 To 5
            s = s & rw(i).PadRight(CellWidth(i)) & " |  "
        Next
        s = s & rw(6).PadRight(CellWidth(6))
        Return s
    End Function
    Public Function RowToString(ByVal row As Integer) As String
        Dim s As String = "   "
        Dim c As Integer
        Dim sar() As String = myTable(row)
        For c = 0 To sar.Length - 1
            Dim tmp As String
            tmp = sar(c).PadRight(CellWidth(c))
            If c <> sar.Length - 1 Then
                s = s & tmp & " |  "
            Else
                s = s & tmp
            End If
        Next
        Return s
    End Function
    Public Sub AddHeaderUnit(ByVal SArray() As String)
        unit = SArray
    End Sub

    Public Function UnitToString() As String
        Dim s As String = "   "
        Dim c As Integer
        Dim sar() As String = unit
        For c = 0 To sar.Length - 1
            Dim tmp As String
            tmp = sar(c).PadRight(CellWidth(c))
            If c <> sar.Length - 1 Then
                s = s & tmp & " |  "
            Else
                s = s & tmp
            End If
        Next
        Return s
    End Function
    Public Function GetTableHeader() As String
        Dim h As String = ""
        Dim c = 0
        Dim CellW = 0
        Dim vol = 0

        h = h & RowToString(0) ' Adding Header row to returned string -- This is the same for both to and from string.
        h = h & vbCr
        If Not unit Is Nothing Then
            h = h & UnitToString() & vbCr  ' display units
        End If
        If c = 0 Then

            For CellW = 0 To myTable(0).Length - 1
                For vol = 0 To CellWidth(CellW)
                    h = h & "-"
                Next
                If CellW <> myTable(0).Length - 1 Then
                    h = h & "----"
                End If
            Next
            h = h & ""
        End If
        Return h
    End Function

    Public Function AddRowAndReturn(ByVal SArray() As String) As String
        AddRow(SArray)
        Return RowToString(myTable.Length - 1)
    End Function
    Public Function fnAddRowAndReturn(ByVal SArray() As String) As String
        AddRow(SArray)
        Return fnRowToStr(myTable.Length - 1)
    End Function
    Public Function fnFormartRowString(ByVal SArray() As String, addtoTable As Boolean) As String
        If addtoTable = True Then
            AddRow(SArray)
        End If

        Dim i As Integer
        Dim out As String = "   "
        Dim tmp As String
        For i = 0 To SArray.Length - 1
            tmp = SArray(i).PadRight(CellWidth(i))
            If i <> SArray.Length - 1 Then
                out = out & tmp & " |  "
            Else
                out = out & tmp
            End If
        Next
        Return out
    End Function
    Public Function getCount() As Integer
        Return count
    End Function

    Public Function GetTableHeaderString() As String
        Dim c As Integer

        Dim h As String = ""
        h = RowToString(0)
        h = h & vbCr  ' Adding Header row to returned string -- This is the same for both to and from string.
        Dim sar() As String = myTable(0)
        If Not unit Is Nothing Then
            h = h & UnitToString() & vbCr  ' display units
        End If

        Dim vol As Integer = 0
        For c = 0 To sar.Length - 1
            For vol = 0 To CellWidth(c)
                h = h & "-"
            Next
            If c <> sar.Length - 1 Then
                h = h & "----"
            End If
        Next
        h = h & vbCr
        Return h
    End Function

    Public Overrides Function ToString() As String
        Dim c As Integer
        Dim col As Integer

        Dim h As String = ""
        For c = 0 To count - 1
            h = h & RowToString(c)
            h = h & vbCr
            If c = 0 Then
                Dim sar() As String = myTable(0)

                If Not unit Is Nothing Then
                    h = h & UnitToString() & vbCr  ' display units
                End If

                Dim vol As Integer = 0
                For col = 0 To sar.Length - 1
                    For vol = 0 To CellWidth(col)
                        h = h & "-"
                    Next
                    If col <> sar.Length - 1 Then
                        h = h & "----"
                    End If
                Next
                h = h & vbCr
            End If
        Next
        Return h
    End Function
End Class

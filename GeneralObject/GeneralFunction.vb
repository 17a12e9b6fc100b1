''' <summary>
''' Conversions that the program applies to dates and to cell values read from the database.
''' </summary>
Public Class GeneralFunction

    ''' <summary>
    ''' Takes a date written day/month/year (the dd/MM/yyyy short date pattern, a time may follow)
    ''' and returns it as month/day/year text, which SQL Server reads in its us_english default.
    ''' </summary>
    Public Function MDY(ByVal s As String) As String
        Dim parts() As String = s.Trim.Split(" "c)(0).Split("/"c, "-"c, "."c)
        Return CInt(parts(1)).ToString("00") & "/" & CInt(parts(0)).ToString("00") & "/" & parts(2)
    End Function

    Public Function DungSai(ByVal obj As Object) As Boolean
        If obj Is Nothing OrElse obj Is DBNull.Value Then Return False
        Return CBool(obj)
    End Function

    Public Function Chuoi(ByVal obj As Object) As String
        If obj Is Nothing OrElse obj Is DBNull.Value Then Return ""
        Return CStr(obj)
    End Function

    Public Function SoThuc(ByVal obj As Object) As Double
        If obj Is Nothing OrElse obj Is DBNull.Value Then Return 0
        Return CDbl(obj)
    End Function

    Public Function SoNguyen(ByVal obj As Object) As Integer
        If obj Is Nothing OrElse obj Is DBNull.Value Then Return 0
        Return CInt(obj)
    End Function

End Class

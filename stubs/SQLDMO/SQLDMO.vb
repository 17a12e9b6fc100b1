' Stand-in for SQL-DMO, the COM library of SQL Server's tools, which this machine cannot have (no
' COM). Not SQL-DMO: only the types and members that frmConfigDuLieuDich calls. Registered servers
' come from RegisteredServers.txt beside the program, one server a line, all in one group; with no
' file there are none. SQLServer connects through SqlClient.

Public Class Application
    Private ReadOnly m_Groups As New ServerGroups()

    Public ReadOnly Property ServerGroups() As ServerGroups
        Get
            Return m_Groups
        End Get
    End Property
End Class

Public Class ServerGroups
    Implements IEnumerable
    Private ReadOnly m_Items As New List(Of ServerGroup)
    Private ReadOnly m_FromFile As Boolean

    Public Sub New(Optional ByVal fromFile As Boolean = True)
        m_FromFile = fromFile
    End Sub

    ''' <summary>Reads the registered servers again.</summary>
    Public Sub Refresh()
        m_Items.Clear()
        If Not m_FromFile Then Return
        Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RegisteredServers.txt")
        If Not File.Exists(path) Then Return
        Dim group As New ServerGroup()
        For Each line As String In File.ReadAllLines(path)
            If line.Trim <> "" Then group.RegisteredServers.Add(New RegisteredServer(line.Trim))
        Next
        m_Items.Add(group)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_Items.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_Items.GetEnumerator()
    End Function
End Class

Public Class ServerGroup
    Private ReadOnly m_Groups As New ServerGroups(False)
    Private ReadOnly m_Servers As New List(Of RegisteredServer)

    Public ReadOnly Property ServerGroups() As ServerGroups
        Get
            Return m_Groups
        End Get
    End Property

    Public ReadOnly Property RegisteredServers() As List(Of RegisteredServer)
        Get
            Return m_Servers
        End Get
    End Property
End Class

Public Class RegisteredServer
    Private ReadOnly m_Name As String

    Public Sub New(ByVal name As String)
        m_Name = name
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property
End Class

Public Class Database
    Private ReadOnly m_Name As String

    Public Sub New(ByVal name As String)
        m_Name = name
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property
End Class

Public Class SQLServer
    Private m_Cnstr As String

    ''' <summary>Logs in to the server; a wrong server or login raises the server's error.</summary>
    Public Sub Connect(ByVal ServerName As String, ByVal Login As String, ByVal Password As String)
        Dim cnstr As String = "server=" & ServerName & ";uid=" & Login & ";pwd=" & Password & ";database=master"
        Using cn As New SqlClient.SqlConnection(cnstr)
            cn.Open()
        End Using
        m_Cnstr = cnstr
    End Sub

    ''' <summary>Starting a SQL Server service is beyond this stand-in: it always raises.</summary>
    Public Sub Start(ByVal StartMode As Boolean, ByVal Server As String, ByVal Login As String, ByVal Password As String)
        Throw New NotSupportedException("The SQL-DMO stand-in cannot start a SQL Server service.")
    End Sub

    ''' <summary>Ends the session that Connect began.</summary>
    Public Sub DisConnect()
        m_Cnstr = Nothing
    End Sub

    ''' <summary>The databases of the connected server.</summary>
    Public ReadOnly Property Databases() As List(Of Database)
        Get
            Dim list As New List(Of Database)
            Using cn As New SqlClient.SqlConnection(m_Cnstr)
                cn.Open()
                Using r As SqlClient.SqlDataReader = New SqlClient.SqlCommand("select name from master..sysdatabases", cn).ExecuteReader()
                    While r.Read()
                        list.Add(New Database(r.GetString(0)))
                    End While
                End Using
            End Using
            Return list
        End Get
    End Property
End Class

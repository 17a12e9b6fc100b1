' Reads SQL Server connection settings from key=value ini files beside the executable into shared
' module fields, builds a connection string and a DataOperation for a source and a target
' database, and offers helpers to bind tables to controls and to query or save tables.
' GetSystemInfo must run before m_DataAccess is used. GetSystemInfo_DuLieuDich fills the target
' fields, and ChangeSystemInfo_DuLieuDich writes those same fields back to disk and then rereads
' them, so they must be set before it is called.
Imports GeneralObject
Imports System.IO
Imports System.Data.SqlClient
Module HamDungChung

#Region " For data manipulating and displaying"

    Public Sub FillDataGrid(ByRef myGrid As DataGrid, ByVal myDataset As DataSet, ByVal iBang As Integer)
        myGrid.DataSource = myDataset.Tables(iBang)
    End Sub

    ''' <summary>
    ''' With NewEmp set, a row with empty value and text is inserted at index 0 of the caller's own
    ''' table, so each such call adds one more blank row to it; both columns must accept an empty
    ''' string.
    ''' </summary>
    Public Sub FillListControl(ByRef myListControl As ListControl, ByVal dt As DataTable, ByVal strDataValue As String, ByVal strDataText As String, Optional ByVal NewEmp As Boolean = False)
        If NewEmp Then
            Dim r As DataRow = dt.NewRow
            r(strDataValue) = ""
            r(strDataText) = ""
            dt.Rows.InsertAt(r, 0)
        End If

        myListControl.DataSource = dt
        myListControl.ValueMember = strDataValue
        myListControl.DisplayMember = strDataText
    End Sub

    Public Sub FillMulticolumnCombox(ByRef myComboBox As TVMultiColumnComboBox, ByVal dTable As DataTable, ByVal iColumnNum As Integer, _
                                            ByVal strWidth As String, ByVal strColumnNames() As String, Optional ByVal sDieuKien As String = "")
        myComboBox.Items.Clear()
        myComboBox.ColumnNum = iColumnNum
        myComboBox.ColumnWidth = strWidth
        myComboBox.SourceDataString = strColumnNames
        ' The condition uses DataTable.Select expression syntax; matching rows are copied into a
        ' clone so the source table is not changed, while an empty condition binds the original
        ' table directly.
        If sDieuKien.Length > 0 Then
            Dim dt As DataTable = dTable.Clone
            Dim dr1 As DataRow, dr2 As DataRow
            For Each dr1 In dTable.Select(sDieuKien)
                dr2 = dt.NewRow
                dr2.ItemArray = dr1.ItemArray
                dt.Rows.Add(dr2)
            Next
            myComboBox.SourceDataTable = dt
        Else : myComboBox.SourceDataTable = dTable
        End If
    End Sub

#End Region

    Public Sub GetSystemInfo()
        ' File number 1 is fixed, so the same number is reused here and in
        ' GetSystemInfo_DuLieuDich.
        FileOpen(1, Application.StartupPath + "\Config.ini", OpenMode.Input) ' Dùng riêng biệt không cho đụng dến      
        Dim cnn As SqlConnection
        Dim intPos As Integer
        Dim strKey, strValue As String
        While Not EOF(1)
            strValue = LineInput(1)
            ' InStr is 1-based: for "Server=abc" intPos is 7, Substring(0, 6) gives "Server" and
            ' Substring(7) gives "abc". Lines without "=" (such as "[Config]") are skipped, keys
            ' match case-insensitively, unknown keys are ignored and a repeated key overwrites the
            ' earlier value.
            intPos = InStr(1, strValue, "=")
            If intPos > 0 Then
                strKey = strValue.Substring(0, intPos - 1)
                strValue = strValue.Substring(intPos)
                Select Case UCase(strKey)
                    Case "SERVER"
                        sSERVER = strValue
                    Case "UID"
                        sUID = strValue
                    Case "PWD"
                        sPWD = strValue
                    Case "DATABASE"
                        sDatabase = strValue
                End Select
            End If
        End While
        FileClose(1)
        sCnstr = "server=" & sSERVER & ";uid=" & sUID & ";pwd=" & sPWD & ";database=" & sDatabase
        ' Opening and closing once tests that the settings reach the server; a failure throws
        ' here, before m_DataAccess is assigned.
        cnn = New SqlConnection(sCnstr)
        cnn.Open()
        cnn.Close()
        m_DataAccess = New DataOperation(sCnstr)
    End Sub
    Public Sub GetSystemInfo_DuLieuDich()
        Dim intPos As Integer
        Dim strKey, strValue As String
        ' When the file is missing, the config dialog is shown and the target fields and
        ' m_DataAccess_Dich are left as they were; unlike GetSystemInfo, no test connection is
        ' made on either path.
        If Not File.Exists(Application.StartupPath + "\Config_DuLieuDich.ini") Then
            MsgBox("Kiểm tra dữ liệu đích!!!", MsgBoxStyle.Information)
            Dim frmconfig As New frmConfigDuLieuDich
            frmconfig.ShowDialog()
        Else
            FileOpen(1, Application.StartupPath + "\Config_DuLieuDich.ini", OpenMode.Input) ' Dùng riêng biệt không cho đụng dến      
            While Not EOF(1)
                strValue = LineInput(1)
                intPos = InStr(1, strValue, "=")
                If intPos > 0 Then
                    strKey = strValue.Substring(0, intPos - 1)
                    strValue = strValue.Substring(intPos)
                    Select Case UCase(strKey)
                        Case "SERVER"
                            sSERVER_Dich = strValue
                        Case "UID"
                            sUID_Dich = strValue
                        Case "PWD"
                            sPWD_Dich = strValue
                        Case "DATABASE"
                            sDatabase_Dich = strValue
                    End Select
                End If
            End While
            FileClose(1)
            sCnstr_Dich = "server=" & sSERVER_Dich & ";uid=" & sUID_Dich & ";pwd=" & sPWD_Dich & ";database=" & sDatabase_Dich
            m_DataAccess_Dich = New DataOperation(sCnstr_Dich)
        End If
    End Sub
    Public Sub ChangeSystemInfo_DuLieuDich()
        Dim strPath As String = Application.StartupPath + "\Config_DuLieuDich.ini"

        ' The "[Config]" header has no "=" and is skipped on reading; the reread at the end keeps
        ' sCnstr_Dich and m_DataAccess_Dich in step with the fields just written.
        File.Delete(strPath)
        Dim sWriter As StreamWriter = File.CreateText(strPath)

        sWriter.WriteLine("[Config]")
        sWriter.WriteLine("Server=" & sSERVER_Dich)
        sWriter.WriteLine("Database=" & sDatabase_Dich)
        sWriter.WriteLine("UID=" & sUID_Dich)
        sWriter.WriteLine("PWD=" & sPWD_Dich)
        sWriter.Flush()
        sWriter.Close()
        GetSystemInfo_DuLieuDich()
    End Sub

    ''' <summary>
    ''' Nothing and DBNull both become ""; any other value goes through CStr.
    ''' </summary>
    Public Function Chuoi(ByVal obj As Object) As String
        If obj Is Nothing Then Return ""
        If obj Is System.DBNull.Value Then Return ""
        Return CStr(obj)
    End Function

    ''' <summary>
    ''' On SqlException the message shows the SQL text and the function ends without a Return, so
    ''' the caller receives Nothing.
    ''' </summary>
    Public Function Table(ByVal cn As SqlConnection, ByVal sSql As String) As DataTable
        Try
            Dim da As New SqlDataAdapter(sSql, cn)
            Dim dt As New DataTable("Table")
            da.Fill(dt)
            da = Nothing
            Return dt
        Catch ex As SqlException
            MsgBox("Không thể truy vấn dữ liệu." & vbCr & "SQLEx:" & sSql & vbCr & "Lỗi:" & ex.Message)

        End Try
    End Function
    ''' <summary>
    ''' ExecuteReader does not open the connection, so cn must already be open; the result is True
    ''' when the query yields at least one row.
    ''' </summary>
    Public Function KiemTraDuLieu(ByVal cn As SqlConnection, ByVal sSql As String) As Boolean
        Dim cmd As New SqlCommand(sSql, cn)
        Dim dr As SqlDataReader = cmd.ExecuteReader
        cmd = Nothing
        KiemTraDuLieu = dr.HasRows
        dr.Close()
    End Function
    Public Function UpdateTable(ByVal cn As SqlConnection, ByVal dt As DataTable, ByVal sSql As String) As Boolean
        'Khi dung ham nay can them du lieu insert, delete or update
        Dim da As SqlDataAdapter
        Dim bd As SqlCommandBuilder
        Dim tran As SqlTransaction
        Try
            da = New SqlDataAdapter(sSql, cn)
            bd = New SqlCommandBuilder(da)
            ' The transaction is begun on the connection of the builder's insert command, which is
            ' cn, so cn must be open before the call.
            tran = bd.GetInsertCommand.Connection.BeginTransaction
            da.InsertCommand = bd.GetInsertCommand
            da.InsertCommand.Transaction = tran
            da.DeleteCommand = bd.GetDeleteCommand
            da.DeleteCommand.Transaction = tran
            da.UpdateCommand = bd.GetUpdateCommand
            da.UpdateCommand.Transaction = tran
            ' Rows whose string ID is empty or null are marked deleted before saving. Looping from
            ' the end keeps indexes valid, because deleting an Added row removes it from the
            ' collection, while an Unchanged row becomes a DELETE in the update.
            If Not dt.Columns.Item("ID") Is Nothing Then
                If dt.Columns.Item("ID").DataType Is Type.GetType("System.String") Then
                    Dim i As Integer
                    Dim row As DataRow
                    For i = dt.Rows.Count - 1 To 0 Step -1
                        row = dt.Rows(i)
                        If row.RowState <> DataRowState.Deleted Then
                            If Chuoi(row("ID")) = "" Then
                                row.Delete()
                            End If
                        End If
                    Next
                End If
            End If
            ' Inserts, updates and deletes all run inside the one transaction, and it is committed
            ' only after every command succeeds.
            da.Update(dt)
            tran.Commit()
            da = Nothing
            bd = Nothing
            Return True
        Catch sqlEx As SqlException
            ' tran is still Nothing if the failure came before BeginTransaction. Other exceptions
            ' reach the caller after the same rollback.
            If Not tran Is Nothing Then tran.Rollback()
            Return False
        Catch ex As Exception
            If Not tran Is Nothing Then tran.Rollback()
            Throw
        End Try
    End Function

End Module
''' <summary>
''' Source database settings, filled by GetSystemInfo.
''' </summary>
Module DuLieuNguon
    Public m_DataAccess As DataOperation
    Public sSERVER As String = ""
    Public sDatabase As String = ""
    Public sUID As String = ""
    Public sPWD As String = ""
    Public sCnstr As String = ""
End Module
''' <summary>
''' Target database settings, filled by GetSystemInfo_DuLieuDich and written to disk by
''' ChangeSystemInfo_DuLieuDich.
''' </summary>
Module DuLieuDich
    Public m_DataAccess_Dich As DataOperation
    Public sSERVER_Dich As String = ""
    Public sDatabase_Dich As String = ""
    Public sUID_Dich As String = ""
    Public sPWD_Dich As String = ""
    Public sCnstr_Dich As String = ""
End Module
''' <summary>
''' Shared GeneralFunction instance and numeric codes used across the program.
''' </summary>
Module LoiData
    Public mFunction As New GeneralFunction
    Public Const srError As Integer = 522
    Public Const srInsertData As Integer = 523
    Public Const srOpenData As Integer = 524
    Public Const srUpdateData As Integer = 525
    Public Const srDeleteData As Integer = 526
    Public Const srConnectData As Integer = 527
    Public Const srWrongFormat As Integer = 529
End Module

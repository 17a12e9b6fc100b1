' Wraps one SqlConnection that is opened in the constructor and runs SQL text against it. Queries
' return a DataTable, the first DataRow, a Collection of one row's values keyed by column name, or
' a has-rows flag. Commands run singly, as one transaction over a batch, or through an adapter
' that saves a DataTable's pending changes. Every public method except UpdateTable first reopens
' the connection if it is not open, and every one appends its SQL with a timestamp to a log file
' before running it. SqlExceptions go to RaiseDataError, which matches the server message against
' known phrases and table names and raises a VB error with a Vietnamese message for the user.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Public Class DataOperation

#Region "Declare"
    Const srInsertData As Integer = 523
    Const srOpenData As Integer = 524
    Const srUpdateData As Integer = 525
    Const srDeleteData As Integer = 526
    Const srConnectData As Integer = 527

    ''' <summary>
    ''' The log file sits in the application's startup folder. Every instance of this class appends
    ''' to the same file through its own writer.
    ''' </summary>
    Private sPath As String = Application.StartupPath & "\logfile.txt"
    ''' <summary>
    ''' Opened on the first log write and kept open for the life of the object, so later calls reuse
    ''' it instead of reopening the file.
    ''' </summary>
    Private oWrite As StreamWriter
    Private m_Cn As SqlConnection
    Private m_Dsn As String
#End Region

#Region "Khoi tao"
    ''' <summary>
    ''' If Open fails, the error is only shown in a message box and the object is still created.
    ''' m_Cn keeps the unopened connection, and ReConnect tries to open it again on the next call.
    ''' </summary>
    Public Sub New(ByVal sDsn As String)
        Try
            m_Dsn = sDsn
            m_Cn = New SqlConnection(sDsn)
            m_Cn.Open()
        Catch ex as Exception
            MsgBox(ex.Message,MsgBoxStyle.Critical)
        End Try
    End Sub
#End Region

#Region "Lay du lieu"
#Region "ADO"
    ''' <summary>
    ''' Runs any SELECT text and returns the whole result as a DataTable named "Table". Only
    ''' SqlException is translated by RaiseDataError. Any other exception reaches the caller
    ''' unchanged.
    ''' </summary>
    Public Function Table(ByVal mySql As String) As DataTable
        Try
            ' Reopens the connection first, so Fill uses it and leaves it open afterwards.
            ReConnect()
            TaoFileTextGhiNhanQuaTrinhDuLieu(mySql)
            Dim da As New SqlDataAdapter(mySql, m_Cn)
            Dim dt As New DataTable("Table")
            da.Fill(dt)
            da = Nothing
            Return dt
        Catch ex As SqlException
            RaiseDataError("Table", ex, "Không thể truy vấn dữ liệu." & vbCr & "SQLEx:" & mySql & vbCr & "Lỗi:" & ex.Message)
        End Try
    End Function

    Public Function Row(ByVal myTableName As String, ByVal strID As String) As DataRow
        Dim mySql As String
        mySql = "Select * from " & myTableName & " where ID=@ID"
        Try
            ReConnect()
            TaoFileTextGhiNhanQuaTrinhDuLieu(mySql)
            Dim da As New SqlDataAdapter(mySql, m_Cn)
            ' A Nothing ID is sent as an empty string, so the parameter always carries a value.
            da.SelectCommand.Parameters.AddWithValue("@ID", If(strID, ""))
            Dim dt As New DataTable("Table")
            da.Fill(dt)
            da = Nothing
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)
            Else
                ' When no row matches, returns a new row that has the table's columns but is not
                ' attached to the table. Its RowState is Detached, which lets a caller tell "not
                ' found" apart from a real row without a null check.
                Return dt.NewRow()
            End If
        Catch ex As SqlException
            RaiseDataError("Row", ex, "Không thể truy vấn dữ liệu" & myTableName & vbCr & "SQLEx:" & mySql & vbCr & "Lỗi:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same first-row-or-detached-new-row rule as the ID lookup, but for arbitrary SELECT text. Any
    ''' rows after the first are read and then ignored.
    ''' </summary>
    Public Function Row(ByVal mySql As String) As DataRow
        Try
            ReConnect()
            TaoFileTextGhiNhanQuaTrinhDuLieu(mySql)
            Dim da As New SqlDataAdapter(mySql, m_Cn)
            Dim dt As New DataTable("Table")
            da.Fill(dt)
            da = Nothing
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)
            Else
                Return dt.NewRow()
            End If
        Catch ex As SqlException
            RaiseDataError("Row", ex, "Không thể truy vấn dữ liệu " & vbCr & ".SQLEx:" & mySql & vbCr & "Lỗi:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first row's values in a VB Collection, with each value keyed by its column name.
    ''' If the query returns no row, the Collection is empty. The reader is opened before the Try,
    ''' so a failure in ExecuteReader reaches the caller without going through RaiseDataError.
    ''' </summary>
    Public Function Fields(ByVal mySql As String) As Collection
        ReConnect()
        TaoFileTextGhiNhanQuaTrinhDuLieu(mySql)
        Dim col As New Collection
        Dim cmd As New SqlCommand(mySql, m_Cn)
        ' SingleRow tells the provider only one row is wanted, which matches reading a single
        ' record below.
        Dim r As SqlDataReader = cmd.ExecuteReader(CommandBehavior.SingleRow)
        Try
            TaoFileTextGhiNhanQuaTrinhDuLieu(mySql)
            'Lấy giá trị của 1 row
            If r.Read Then
                For i As Integer = 0 To r.FieldCount - 1
                    ' Collection keys are compared without regard to case. Two result columns with
                    ' the same name therefore make Add throw, and that exception is handled by the
                    ' general Catch below, which closes the reader and rethrows.
                    col.Add(r.GetValue(i), r.GetName(i))
                Next
            End If
            r.Close()
            cmd = Nothing
            r = Nothing
            Return col

        Catch ex As SqlException
            r.Close()
            cmd = Nothing
            r = Nothing
            RaiseDataError("Fields", ex, "Không thể truy vấn dữ liệu" & vbCr & ".SQLEx:" & mySql & vbCr & "Lỗi:" & ex.Message)
        Catch ex As Exception
            ' Closing the reader here releases the connection for the next command before the
            ' non-SQL error is rethrown.
            r.Close()
            Throw
        End Try
    End Function

#End Region


#Region "Dao gia cong"
    ''' <summary>
    ''' Saves the added, modified and deleted rows of myTable. mySql must be the SELECT that the
    ''' table's rows came from. SqlCommandBuilder derives the INSERT, UPDATE and DELETE commands
    ''' from that SELECT, so it needs to return a key column. Each row's RowState decides which
    ''' command runs for it.
    ''' </summary>
    Public Function UpdateTable(ByVal myTable As DataTable, ByVal mySql As String) As Boolean
        Try
            TaoFileTextGhiNhanQuaTrinhDuLieu(mySql)
            Dim da As New SqlDataAdapter(mySql, m_Cn)
            'Tao cac command de Update
            Dim cmd As New SqlCommandBuilder(da)
            da.InsertCommand = cmd.GetInsertCommand
            da.DeleteCommand = cmd.GetDeleteCommand()
            da.UpdateCommand = cmd.GetUpdateCommand()
            da.Update(myTable)
            da = Nothing
            cmd = Nothing
            Return True
        Catch ex As SqlException
            RaiseDataError("UpdateTable", ex, "Không thể cập nhật dữ liệu bảng " & myTable.TableName & vbCr & "Lỗi:" & ex.Message)
            ' Every path through RaiseDataError ends in Err.Raise, so a SqlException reaches the
            ' caller as a raised error rather than as a False result.
            Return False
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Runs one non-query statement and returns True once it completes. ReConnect sits outside the
    ''' Try, so a failure to open the connection is not translated by RaiseDataError.
    ''' </summary>
    Public Function Excecute(ByVal mySql As String) As Boolean
        ReConnect()
        Try
            TaoFileTextGhiNhanQuaTrinhDuLieu(mySql)
            Dim cmd As New SqlCommand(mySql, m_Cn)
            ' CommandTimeout is counted in seconds, so a long statement is given up to 30000
            ' seconds before it times out.
            cmd.CommandTimeout = 30000
            cmd.ExecuteNonQuery()
            cmd = Nothing
            Return True
        Catch ex As SqlException
            RaiseDataError("Execute", ex, "Không thể thực hiện lệnh, vui lòng kiểm tra câu lệnh thực thi." & vbCr & "SQlEx:" & mySql & vbCr & "Lỗi:" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs every statement in colSql in order, inside one transaction, so they all take effect or
    ''' none does. An empty collection returns True without opening a transaction.
    ''' </summary>
    Public Function ExcecuteBatch(ByVal colSql As Collection, Optional ByVal prg As System.Windows.Forms.ProgressBar = Nothing) As Boolean
        ReConnect()
        ' Without a caller's bar, a hidden ProgressBar is created so the progress updates below
        ' always have a target.
        If prg Is Nothing Then prg = New ProgressBar
        prg.Value = 0
        If colSql.Count > 0 Then
            'Khoi tao bo hien thi
            prg.Maximum = colSql.Count
            Dim mySql As Object
            Dim trans As SqlTransaction
            Dim cmd As SqlCommand
            Try
                trans = m_Cn.BeginTransaction()
                For Each mySql In colSql
                    TaoFileTextGhiNhanQuaTrinhDuLieu(mySql)
                    cmd = New SqlCommand(mySql, m_Cn)
                    ' Each command must be enlisted in the open transaction. The connection
                    ' refuses commands without it while a transaction is pending.
                    cmd.Transaction = trans
                    cmd.ExecuteNonQuery()
                    prg.Value += 1
                Next
                ' Commit runs only after every statement has succeeded.
                trans.Commit()
                Return True
            Catch ex As SqlException
                If Not trans Is Nothing Then trans.Rollback()
                RaiseDataError("ExcecuteBatch", ex, "Không thể thực hiện lệnh, vui lòng kiểm tra câu lệnh thực thi." & vbCr & "SQlEx:" & mySql & vbCr & "Lỗi:" & ex.Message)
                Return False
            End Try
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True when the query yields at least one row. The rows themselves are never read, and
    ''' the reader is closed before returning.
    ''' </summary>
    Public Function KiemTraDuLieu(ByVal mySql As String) As Boolean
        ReConnect()
        TaoFileTextGhiNhanQuaTrinhDuLieu(mySql)
        Dim cmd As New SqlCommand(mySql, m_Cn)
        Dim r As SqlDataReader = cmd.ExecuteReader()
        Try
            cmd = Nothing
            Dim bHasRows As Boolean
            bHasRows = r.HasRows
            r.Close()
            Return bHasRows
        Catch ex As SqlException
            cmd = Nothing
            r.Close()
            RaiseDataError("KiemTraDuLieu", ex, "Không thể kiểm tra dữ liệu " & vbCr & ".SQLEx:" & mySql & vbCr & "Lỗi:" & ex.Message)
        End Try
    End Function
#End Region

#Region "Xu ly du lieu"
    ''' <summary>
    ''' Turns a SqlException into a VB error with a user-facing title and message. It works by
    ''' testing the upper-cased server message with InStr for known phrases: primary key violations,
    ''' UPDATE, INSERT and DELETE conflicts, and truncation. Within each phrase it then tests for
    ''' table names in a fixed order, and the first name found decides the message. Because these
    ''' are substring tests, a name that contains another one matches both. Every path ends in
    ''' Err.Raise, and Err.Raise throws, so the Exit Sub lines are only reached if a raise is
    ''' skipped.
    ''' </summary>
    Private Sub RaiseDataError(ByVal sFunction As String, ByVal Ex As SqlException, Optional ByVal sNotifyText As String = "")
        Dim strMess As String = Ex.Message.ToUpper
        If InStr(strMess, "VIOLATION OF PRIMARY KEY CONSTRAINT") > 0 Then
            If InStr(strMess, "DM_VATTU") > 0 Then
                ' Each raise keeps the server's error number and appends the upper-cased server
                ' text, so the original detail stays visible to the user.
                Err.Raise(Ex.Number, "Cập nhật mặt hàng", "Trùng mã hàng!!!" & vbCr & strMess)
            Else
                If InStr(strMess, "DM_DOITUONGCONGNO") > 0 Then
                    Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Trùng mã đối tượng công nợ!!!" & vbCr & strMess)
                Else
                    If InStr(strMess, "DM_KHUVUC") > 0 Then
                        Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Trùng mã khu vực!!!" & vbCr & strMess)
                    Else
                        If InStr(strMess, "DM_LOAIDOITUONGCONGNO") > 0 Then
                            Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Trùng mã loại đối tượng công nợ!!!" & vbCr & strMess)
                        Else
                            If InStr(strMess, "DM_TAIKHOAN") > 0 Then
                                Err.Raise(Ex.Number, "Cập nhật tài khoản", "Trùng mã tài khoản!!!" & vbCr & strMess)
                            Else
                                If InStr(strMess, "DM_LOAITAIKHOAN") > 0 Then
                                    Err.Raise(Ex.Number, "Cập nhật tài khoản", "Trùng mã loại hình tài khoản!!!" & vbCr & strMess)
                                Else
                                    If InStr(strMess, "PS_TAISAN") > 0 Then
                                        Err.Raise(Ex.Number, "Cập nhật tài sản", "Trùng mã tài sản!!!" & vbCr & strMess)
                                    Else
                                        If InStr(strMess, "PS_CHIPHITRARUOC") > 0 Then
                                            Err.Raise(Ex.Number, "Cập nhật chi phí trả trước", "Trùng mã chi phí trả trước!!!" & vbCr & strMess)
                                        Else
                                            If InStr(strMess, "DM_NOIDUNGNGHIEPVU") > 0 Then
                                                Err.Raise(Ex.Number, "Cập nhật nghiệp vụ", "Trùng mã nghiệp vụ!!!" & vbCr & strMess)
                                            Else
                                                Err.Raise(Ex.Number, "Cập nhậtdữ liệu", "Trùng mã!!!" & vbCr & strMess)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            If InStr(strMess, "UPDATE STATEMENT CONFLICTED WITH COLUMN") > 0 Then
                If InStr(strMess, "DM_VATTU") > 0 Then
                    If InStr(strMess, "PS_CHITIET") > 0 Or InStr(strMess, "PS_DONHANGCHITIET") > 0 Or InStr(strMess, "TK_GIAVONTONGHOP") > 0 Or InStr(strMess, "TK_GIAVONTHEOKHO") > 0 Then
                        Err.Raise(Ex.Number, "Cập nhật mặt hàng", "Không thể thay đổi mã hàng vì đã có số liệu phát sinh!!!" & vbCr & strMess)
                        Exit Sub
                    Else
                        If InStr(strMess, "DM_LOAIVATTU") > 0 Then
                            Err.Raise(Ex.Number, "Cập nhật mặt hàng", "Nhập sai mã nhóm hàng!!!" & vbCr & strMess)
                            Exit Sub
                        End If
                    End If
                End If
                ' If the message names DM_DOITUONGCONGNO but none of the linked tables, nothing is
                ' raised here. Control falls through to the account check and then to the general
                ' message at the end of the branch.
                If InStr(strMess, "DM_DOITUONGCONGNO") > 0 Then
                    If InStr(strMess, "PS_CHUNGTU") > 0 Or InStr(strMess, "PS_DONHANG") > 0 Or InStr(strMess, "DM_CHIETKHAU") > 0 Then
                        Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Không thể thay đổi mã đối tượng công nợ vì đã có số liệu phát sinh!!!" & vbCr & strMess)
                        Exit Sub
                    Else
                        If InStr(strMess, "DM_KHUVUC") > 0 Then
                            Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Nhập sai mã khu vực!!!" & vbCr & strMess)
                        ElseIf InStr(strMess, "DM_LOAIDOITUONGCONGNO") > 0 Then
                            Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Nhập sai mã loại đối tượng công nợ!!!" & vbCr & strMess)
                        End If
                    End If
                End If
                If InStr(strMess, "DM_TAIKHOAN") > 0 Then
                    If InStr(strMess, "PS_CHITIET") > 0 Or InStr(strMess, "PS_TAISAN") > 0 Or InStr(strMess, "SYS_CHUNGTUKETCHUYEN") > 0 Or InStr(strMess, "SYS_TRICHLOCCACQUY") > 0 Then
                        Err.Raise(Ex.Number, "Cập nhật tài khoản", "Không thể thay đổi mã tài khoản vì đã có số liệu phát sinh!!!" & vbCr & strMess)
                        Exit Sub
                    Else
                        If InStr(strMess, "DM_LOAITAIKHOAN") > 0 Then
                            Err.Raise(Ex.Number, "Cập nhật tài khoản", "Nhập sai loại hình tài khoản!!!" & vbCr & strMess)
                            Exit Sub
                        End If
                    End If
                End If
                ' Any update conflict that none of the table checks above claimed ends here with a
                ' generic "already in use" message.
                Err.Raise(Ex.Number, "Cập nhật dữ liệu", "Không cho phép sửa,xoá vì đã có dữ liệu phát sinh!!!" & vbCr & strMess)
            Else
                If InStr(strMess, "INSERT STATEMENT CONFLICTED WITH COLUMN") > 0 Then
                    If InStr(strMess, "DM_VATTU") > 0 Then
                        If InStr(strMess, "PS_CHITIET") > 0 Or InStr(strMess, "PS_DONHANGCHITIET") > 0 Or InStr(strMess, "TK_GIAVONTONGHOP") > 0 Or InStr(strMess, "TK_GIAVONTHEOKHO") > 0 Then
                            Err.Raise(Ex.Number, "Cập nhật mặt hàng", "Mã hàng không tồn tại. Vui lòng thêm mới trước khi lưu!!!" & vbCr & strMess)
                            Exit Sub
                        Else
                            If InStr(strMess, "DM_LOAIVATTU") > 0 Then
                                Err.Raise(Ex.Number, "Cập nhật mặt hàng", "Nhóm hàng không tồn tại. Vui lòng thêm mới trước khi lưu!!!" & vbCr & strMess)
                                Exit Sub
                            End If
                        End If
                    End If
                    If InStr(strMess, "DM_DOITUONGCONGNO") > 0 Then
                        If InStr(strMess, "PS_CHUNGTU") > 0 Or InStr(strMess, "PS_DONHANG") > 0 Or InStr(strMess, "DM_CHIETKHAU") > 0 Then
                            Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Đối tượng công nợ không tồn tại. Vui lòng thêm mới trước khi lưu!!!" & vbCr & strMess)
                            Exit Sub
                        Else
                            If InStr(strMess, "DM_KHUVUC") > 0 Then
                                Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Khu vực không tồn tại. Vui lòng thêm mới trước khi lưu!!!" & vbCr & strMess)
                            ElseIf InStr(strMess, "DM_LOAIDOITUONGCONGNO") > 0 Then
                                Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Loại đối tượng công nợ không tồn tại. Vui lòng thêm mới trước khi lưu!!!" & vbCr & strMess)
                            End If
                        End If
                    End If
                    If InStr(strMess, "DM_TAIKHOAN") > 0 Then
                        If InStr(strMess, "PS_CHITIET") > 0 Or InStr(strMess, "PS_TAISAN") > 0 Or InStr(strMess, "SYS_CHUNGTUKETCHUYEN") > 0 Or InStr(strMess, "SYS_TRICHLOCCACQUY") > 0 Then
                            Err.Raise(Ex.Number, "Cập nhật tài khoản", "Nhập sai mã tài khoản!!!" & vbCr & strMess)
                            Exit Sub
                        Else
                            If InStr(strMess, "DM_LOAITAIKHOAN") > 0 Then
                                Err.Raise(Ex.Number, "Cập nhật tài khoản", "Nhập sai loại hình tài khoản!!!" & vbCr & strMess)
                            End If
                        End If

                    End If
                End If
                ' This check runs after the INSERT block without an Else. An INSERT message that
                ' matched no table therefore reaches it, fails it, and then goes on to the
                ' truncation check and the default raise.
                If InStr(strMess, "DELETE STATEMENT CONFLICTED WITH COLUMN") > 0 Then
                    If InStr(strMess, "DM_VATTU") > 0 Then
                        If InStr(strMess, "PS_CHITIET") > 0 Or InStr(strMess, "PS_DONHANGCHITIET") > 0 Or InStr(strMess, "TK_GIAVONTONGHOP") > 0 Or InStr(strMess, "TK_GIAVONTHEOKHO") > 0 Then
                            Err.Raise(Ex.Number, "Cập nhật mặt hàng", "Mã hàng đã phát sinh, không được xóa!!!" & vbCr & strMess)
                            Exit Sub
                        Else
                            If InStr(strMess, "DM_LOAIVATTU") > 0 Then
                                Err.Raise(Ex.Number, "Cập nhật mặt hàng", "Mã nhóm hàng đã phát sinh,không được xóa!!!" & vbCr & strMess)
                                Exit Sub
                            End If
                        End If
                    End If
                    ' Here the message is tested for each master table in turn. The first table
                    ' name found decides which "already in use, cannot delete" message is shown,
                    ' and a generic one is used when none is found.
                    If InStr(strMess, "DM_DOITUONGCONGNO") > 0 Then
                        Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Mã đối tượng công nợ đã phát sinh, không được xóa!!!" & vbCr & strMess)
                    Else
                        If InStr(strMess, "DM_KHUVUC") > 0 Then
                            Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Mã khu vực đã phát sinh, không được xóa!!!" & vbCr & strMess)
                        Else
                            If InStr(strMess, "DM_LOAIDOITUONGCONGNO") > 0 Then
                                Err.Raise(Ex.Number, "Cập nhật đối tượng công nợ", "Mã loại đối tượng công nợ đã phát sinh, không được xóa!!!" & vbCr & strMess)
                            Else
                                If InStr(strMess, "DM_TAIKHOAN") > 0 Then
                                    Err.Raise(Ex.Number, "Cập nhật tài khoản", "Mã tài khoản đã phát sinh, không được xóa!!!" & vbCr & strMess)
                                Else
                                    If InStr(strMess, "DM_LOAITAIKHOAN") > 0 Then
                                        Err.Raise(Ex.Number, "Cập nhật tài khoản", "Loại hình tài khoản đã phát sinh, không được xóa!!!" & vbCr & strMess)
                                    Else
                                        Err.Raise(Ex.Number, "Cập nhật dữ liệu", "Đã có số liệu phát sinh, không được xóa!!!" & vbCr & strMess)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' For example, a message that names none of the phrases above raises the
                    ' caller's sFunction as the source and sNotifyText as the description, because
                    ' this truncation test is the last phrase checked.
                    If InStr(strMess, "STRING OR BINARY DATA WOULD BE TRUNCATED") > 0 Then
                        Err.Raise(Ex.Number, "Cập nhật dữ liệu", "Dữ liệu nhập quá dài. Vui lòng kiểm tra dữ liệu hoặc liên hệ nhà cung cấp để tăng chiều dài dữ liệu!!!" & vbCr & strMess)
                    Else
                        'Lỗi mặc định
                        Err.Raise(Ex.Number, sFunction, sNotifyText)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends one timestamped line per SQL statement to the log. On Error Resume Next makes any
    ''' file error skip the logging without stopping the query that called it.
    ''' </summary>
    Private Sub TaoFileTextGhiNhanQuaTrinhDuLieu(ByVal sText As String)
        ' Ghi note quá trình truy vấn dữ liệu
        On Error Resume Next
        If Not File.Exists(sPath) Then
            ' Create returns an open stream, which is closed at once so the FileStream below can
            ' open the file.
            File.Create(sPath).Close()
        End If
        If oWrite Is Nothing Then
            ' FileShare.ReadWrite lets other writers, including other instances of this class,
            ' keep the same file open at the same time.
            Dim FS As New FileStream(sPath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
            oWrite = New StreamWriter(FS)
            ' AutoFlush writes each line to disk as soon as it is written, because the writer is
            ' never closed.
            oWrite.AutoFlush = True
        End If
        ' Each line goes at the end of the file, after what this and any other writer have logged.
        oWrite.BaseStream.Seek(0, SeekOrigin.End)
        oWrite.WriteLine(Now.ToString & ": " & sText)
    End Sub
    ''' <summary>
    ''' Converts a field value to a string. Nothing and DBNull both become an empty string, and
    ''' other values go through the VB string conversion, so 5 becomes "5".
    ''' </summary>
    Private Function Chuoi(ByVal obj As Object) As String
        If obj Is Nothing Then Return ""
        If obj Is DBNull.Value Then Return ""
        Return CType(obj, String)
    End Function
    ''' <summary>
    ''' Opens the connection only when its state is not Open. Queries call this first so they keep
    ''' working after the connection has been closed.
    ''' </summary>
    Private Sub ReConnect()
        If m_Cn.State <> ConnectionState.Open Then
            m_Cn.Open()
        End If
    End Sub

#End Region
End Class

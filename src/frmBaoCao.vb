Partial Public Class frmBaoCao

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Must be set before showing; Nothing fails in Load.
    ''' </summary>
    Public tblBang As DataTable
    Private Sub frmBaoCao_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myGrid.DataSource = tblBang
        ' The designer column styles apply only when this matches the table's name.
        tblStyle.MappingName = tblBang.TableName
    End Sub

End Class

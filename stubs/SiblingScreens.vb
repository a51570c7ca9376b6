' Stands in for the document screens of the sibling ERP modules that GL_JE and POST open
' (Lib1 payables, Lib2 receivables, Lib3 inventory, Lib4 cash and bank, POS): one shared form whose
' B_N steps to the record at its ARR_INDEX slot, as the modules' own screens do with MOVE_N, and
' shows the record's fields and item lines read from its table.
Imports CustomClass.CustomModule
Namespace Global.Lib1
    Public Class SIB_DOC
        Inherits Form
        Public WithEvents B_N As New Button With {.Text = "Next >", .Dock = DockStyle.Top}
        Public DGV As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        Public DGV_LINE As New DataGridView With {.Dock = DockStyle.Bottom, .ReadOnly = True, .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        Private T_ID As New TextBox
        Private TBL, MODID As String
        Private IDX As OFFSET
        Private COND() As Object

        Sub New(pTable As String, pIndex As OFFSET, pModule As String, Optional pCond() As Object = Nothing)
            TBL = pTable : IDX = pIndex : MODID = pModule : COND = pCond
            Name = Me.GetType.Name
            Tag = Name
            Text = pModule
            Size = New Size(640, 480)
            DGV.Columns.Add("Field", "Field")
            DGV.Columns.Add("Value", "Value")
            Controls.AddRange({DGV, DGV_LINE, B_N})
        End Sub

        Private Sub B_N_Click(sender As Object, e As EventArgs) Handles B_N.Click
            MOVE_N(TBL, "var_id", "var_id", IDX, {T_ID}, COND)
            Dim DT As DataTable = GetTable(TBL, "*", Nothing, {"var_id", "=", T_ID.Text})
            DGV.Rows.Clear()
            If DT.Rows.Count > 0 Then
                For Each C As DataColumn In DT.Columns
                    DGV.Rows.Add(C.ColumnName, DT(0)(C).ToString)
                Next
                Text = MODID & " - " & T_ID.Text
            End If
            DGV_LINE.DataSource = GetTable("ame_doc_det", "int_line AS `Line`, var_item AS `Item`, dou_qty AS `Quantity`", "int_line", {"var_mod", "=", MODID, "AND", "var_id", "=", T_ID.Text})
        End Sub
    End Class

    Public Class AP_IN
        Inherits SIB_DOC
        Sub New()
            MyBase.New("ame_ap_in", OFFSET.AP_IN, "AP-IN")
        End Sub
    End Class
    Public Class AP_RET
        Inherits SIB_DOC
        Sub New()
            MyBase.New("ame_ap_ret", OFFSET.AP_RET, "AP-RET")
        End Sub
    End Class
    Public Class AP_DN
        Inherits SIB_DOC
        Sub New()
            MyBase.New("ame_ap_dn", OFFSET.AP_DN, "AP-DN")
        End Sub
    End Class
    Public Class AP_PY
        Inherits SIB_DOC
        Sub New()
            MyBase.New("ame_ap_py", OFFSET.AP_PY, "AP-PY")
        End Sub
    End Class
    Public Class AP_RF
        Inherits SIB_DOC
        Sub New()
            MyBase.New("ame_ap_rf", OFFSET.AP_RF, "AP-RF")
        End Sub
    End Class
End Namespace

Namespace Global.Lib2
    Public Class AR_IN
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_ar_in", OFFSET.AR_IN, "AR-IN")
        End Sub
    End Class
    Public Class AR_RET
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_ar_ret", OFFSET.AR_RET, "AR-RET")
        End Sub
    End Class
    Public Class AR_CN
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_ar_cn", OFFSET.AR_CN, "AR-CN")
        End Sub
    End Class
    Public Class AR_PY
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_ar_py", OFFSET.AR_PY, "AR-PY")
        End Sub
    End Class
    Public Class AR_RF
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_ar_rf", OFFSET.AR_RF, "AR-RF")
        End Sub
    End Class
End Namespace

Namespace Global.Lib3
    Public Class IC_TF
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_ic_tf", OFFSET.IC_TF, "IC-TF")
        End Sub
    End Class
    Public Class IC_IU
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_ic_iu", OFFSET.IC_IU, "IC-IU")
        End Sub
    End Class
    Public Class IC_ICUOM
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_ic_icuom", OFFSET.IC_ICUOM, "IC-ICUOM")
        End Sub
    End Class
    Public Class IC_IP
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_ic_ip", OFFSET.IC_IP, "IC-IP")
        End Sub
    End Class
    Public Class IC_IA
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_ic_ia", OFFSET.IC_IA, "IC-IA")
        End Sub
    End Class
End Namespace

Namespace Global.Lib4
    Public Class CB_CAR
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_cb_car", OFFSET.CB_CAR, "CB-CAR")
        End Sub
    End Class
    Public Class CB_CAC
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("ame_cb_cac", OFFSET.CB_CAC, "CB-CAC")
        End Sub
    End Class
End Namespace

Namespace Global.POS
    Public Class AR_IN_POS
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("pos_ar_in", OFFSET.POS_AR_IN, "POS-AR-IN")
        End Sub
    End Class
    Public Class POS_CARD_TRAN
        Inherits Lib1.SIB_DOC
        Sub New()
            MyBase.New("pos_card_tran", OFFSET.POS_CARD_TRAN, "POS-CARD-TRAN")
        End Sub
    End Class
End Namespace

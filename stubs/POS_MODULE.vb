' Stands in for the POS module of the ERP (POS.POS_MODULE): the two theme colours the controls read.
Namespace Global.POS
    Public Module POS_MODULE
        Public POS_COLOR1 As Color = Color.FromArgb(222, 37, 37)
        Public POS_COLOR2 As Color = Color.FromArgb(64, 64, 64)
    End Module
End Namespace

Namespace NestSw
Partial Class FormNest01
    Inherits System.Windows.Forms.Form

    Friend WithEvents TsmBasicMakros As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmEinstellungen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsddBlattFormate As ToolStripMenuItem
    Friend WithEvents TsddStuecklisteVorlage As ToolStripMenuItem
    Friend WithEvents TsddEigTblA As ToolStripMenuItem
    Friend WithEvents TsddEigTblB As ToolStripMenuItem
    Friend WithEvents TsddEigTblC As ToolStripMenuItem
    Friend WithEvents TsddMeineEinstellungen As ToolStripMenuItem
End Class
End Namespace

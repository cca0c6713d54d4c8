Namespace TurningPoint
Partial Class frmRanking
    Inherits System.Windows.Forms.Form

    Friend WithEvents ScaleView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ScaleMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents ItemMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnEItem As System.Windows.Forms.MenuItem
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tbarItems As System.Windows.Forms.ToolBar
    Friend WithEvents btnLoadItems As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSaveItems As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbAdded As System.Windows.Forms.TextBox
End Class
End Namespace

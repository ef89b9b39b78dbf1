Partial Public Class BBBBWiz
    Inherits Global.System.Windows.Forms.Form

    Friend WithEvents optSessions As System.Windows.Forms.RadioButton
    Friend WithEvents ToolBar5 As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkAddGrade As System.Windows.Forms.CheckBox
    Friend WithEvents WebCTID As System.Windows.Forms.ColumnHeader
    Friend WithEvents Name1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Score As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents txtCol As System.Windows.Forms.TextBox
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblCol As System.Windows.Forms.Label
    Friend WithEvents chkReports As System.Windows.Forms.CheckBox
    Friend WithEvents lstPreview As System.Windows.Forms.ListView
    Friend WithEvents lblWarning3 As System.Windows.Forms.Label
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblWarning4 As System.Windows.Forms.Label
    Friend WithEvents pnlOpts As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdImp As System.Windows.Forms.RadioButton
    Friend WithEvents rdExp As System.Windows.Forms.RadioButton
    Friend WithEvents pnlSectionImp As System.Windows.Forms.Panel
    Friend WithEvents lblWarning5 As System.Windows.Forms.Label
    Friend WithEvents lblImpSec As System.Windows.Forms.Label
    Friend WithEvents lblCourseHead As System.Windows.Forms.Label
    Friend WithEvents lstSections As System.Windows.Forms.CheckedListBox
End Class

' Stand-in of MahApps.Metro.Controls.DropDownButton (a WPF control, not available here).
' RKV_UiMain.InitCloudUser only creates one and never uses it, so it is a plain class.
Namespace MahApps.Metro.Controls
    Public Class DropDownButton
    End Class
End Namespace

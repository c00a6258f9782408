' Stand-in for the outside library FamTreeLib: Page.xaml places its Icon control (the fur
' icons), setting only name, size and visibility. It shows nothing here.
Namespace FamTreeLib

    Public Class Icon
        Inherits System.Windows.Controls.UserControl
    End Class

End Namespace

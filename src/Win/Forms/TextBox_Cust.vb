Namespace Win.Forms
''' <summary>
''' The text box that FormControl.GetAllTxtCmbCustControls collects beside ComboBox_Cust.
''' </summary>
Public Class TextBox_Cust
    Inherits System.Windows.Forms.TextBox
End Class
End Namespace

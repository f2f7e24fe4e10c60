''' <exclude />
Partial Public Class SelSelectedValues
End Class

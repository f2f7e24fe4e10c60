''' <exclude />
Partial Public Class SelPersonalValue
End Class

Partial Public Class ContactListDetailed


End Class

option strict on
option explicit on

Partial Public Class inc_copyright
End Class

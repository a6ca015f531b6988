' SortX: MainForm keeps one as _sorter and calls none of its members.
Public Class SortX
End Class

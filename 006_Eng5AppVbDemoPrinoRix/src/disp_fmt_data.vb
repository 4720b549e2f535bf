' Declares the disp_fmt_data class, which has no members.
Imports CyvaDor5

Class disp_fmt_data
End Class

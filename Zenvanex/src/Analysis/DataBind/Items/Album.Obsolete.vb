' Empty obsolete subclass keeping the old Album name usable as AlbumToolbar.
Namespace Analysis.DataBind.Items
    <Obsolete("已经过期,请用AlbumToolbar代替此类")> _
    Public Class Album
        Inherits AlbumToolbar
    End Class
End Namespace

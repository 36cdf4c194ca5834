' Empty obsolete subclass keeping the old Channels name usable as Channel.
Namespace Analysis.DataBind.Items
    <Obsolete("已经过期,请用Channel代替此类")> _
    Public Class Channels
        Inherits Channel

    End Class

End Namespace

Imports Zenvanex.BLL
Imports Zenvanex.DAL

''' <summary>
''' The data jobs through the providers, as the site calls them, against the SQL stand-in.
''' </summary>
Public Class ProviderTests

    ''' <summary>
    ''' One service shared by all calls. Each call works on whatever entity is in Data, so every
    ''' helper sets Data before calling.
    ''' </summary>
    Private ReadOnly Channels As MediaChannels.MediaChannelsService = MediaChannels.Provider.MediaChannelsService

    ''' <summary>
    ''' Fills the required fields and asserts the insert succeeded. The returned entity's ID then
    ''' identifies the new row for later loads and deletes.
    ''' </summary>
    Private Function AddChannel(ByVal name As String, ByVal number As Integer) As MediaChannels.MediaChannels
        Dim c As MediaChannels.MediaChannels = MediaChannels.Provider.NewMediaChannels()
        c.Name = name : c.ImageUrl = "c.jpg" : c.Detail = "d" : c.Number = number
        Channels.Data = c
        Assert.True(Channels.CreateInstance())
        Return c
    End Function

    ''' <summary>
    ''' Sets only the ID. SelectSingleInstance fills the same object, and Nothing is returned when
    ''' no row has that ID.
    ''' </summary>
    Private Function LoadChannel(ByVal id As Guid) As MediaChannels.MediaChannels
        Dim c As MediaChannels.MediaChannels = MediaChannels.Provider.NewMediaChannels()
        c.ID = id
        Channels.Data = c
        Return If(Channels.SelectSingleInstance(), c, Nothing)
    End Function

    <Fact>
    Public Sub CreateSelectUpdateChangedFieldsOnlyDelete()
        Dim name As String = "c" & Guid.NewGuid.ToString("N")
        Dim id As Guid = AddChannel(name, 7).ID
        Dim loaded = LoadChannel(id)
        Assert.Equal(name, loaded.Name)
        Assert.Equal(7, loaded.Number)

        ' A fresh entity with only ID and Detail set. Name and Number must survive the update, so
        ' only fields that were set are written.
        Dim change As MediaChannels.MediaChannels = MediaChannels.Provider.NewMediaChannels()
        change.ID = id
        change.Detail = "changed"
        Channels.Data = change
        Assert.True(Channels.UpdateInstance())
        loaded = LoadChannel(id)
        Assert.Equal("changed", loaded.Detail)
        Assert.Equal(name, loaded.Name)
        Assert.Equal(7, loaded.Number)

        Channels.Data = loaded
        Assert.True(Channels.DeleteInstance())
        Assert.Null(LoadChannel(id))
    End Sub

    <Fact>
    Public Sub PageOfWhereListInOrderCountAndScalar()
        Dim prefix As String = "p" & Guid.NewGuid.ToString("N")
        For i As Integer = 1 To 5
            AddChannel(prefix & i, i)
        Next
        Dim where As New ArrayList From {New SqlWhereParam("Name", prefix, SqlWhereType.Contains, LogicType.And)}
        Dim pages As Integer
        ' Five rows ordered by Number DESC, two per page: (5,4), (3,2), (1). Pages comes back
        ' ByRef as 3, and page 2 holds 3 and 2.
        Dim page As DataTable = Channels.GetPageInstanceByWhereList(2, 2, pages, where, "Number DESC")
        Assert.Equal(3, pages)
        Assert.Equal(New Integer() {3, 2}, page.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Number"))).ToArray())
        Assert.Equal(5, Channels.GetCount(where))
        Assert.Equal(prefix & "5", Channels.ScalarFieldValue(where, "Name", "Number DESC"))
        ' An ID with no channel gives an empty string rather than Nothing.
        Assert.Equal("", Channels.GetChannelNameByID(Guid.NewGuid.ToString))
        ' Returns how many rows the condition deleted, here all five added above.
        Assert.Equal(5, Channels.DeletesIntance(where))
    End Sub

    <Fact>
    Public Sub UpdateFileCountByIdCountsOnTheSharedService()
        Dim c = AddChannel("f" & Guid.NewGuid.ToString("N"), 1)
        Assert.True(Channels.UpdateFileCountByID(c.ID.ToString))
        Assert.Equal(1, LoadChannel(c.ID).FileCount)
        ' Data still holds the entity LoadChannel set on the line before, so this deletes the same
        ' channel.
        Channels.DeleteInstance()
    End Sub

End Class

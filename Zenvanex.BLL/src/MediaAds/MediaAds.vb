' MediaAds is the record for one row of table DT_Media_Ads, with seven columns. Each property's
' setter stores the value and passes the column's index to Updated, and that is the same index as
' in the property's Data attribute. The Edit attributes carry the label text used for editing. The
' constructor gives each new record a fresh Guid, so it has an ID before it is saved.
#Region " 媒体广告业务层信息 "
Namespace MediaAds



    ''' <summary>
    ''' Inherits Columns and TableName from DataBase and implements the properties of IMediaAds.
    ''' </summary>
    Public Class MediaAds
        Inherits DAL.DataBase
        Implements IMediaAds

#Region "属性集"

        ''' <summary>
        ''' Column 0, typed Guid; set in the constructor, and replaced if the ID property is
        ''' assigned.
        ''' </summary>
        Private _ID As Guid
        <ZenvaNex.ComponentModel.Edit(True, "广告ID", True, ZenvaNex.ComponentModel.EditTagType.Text, False), _
        Zenvanex.DAL.ComponentModel.Data(0, Zenvanex.DAL.ComponentModel.DataType.Guid)> _
        Public Property ID() As Guid Implements IMediaAds.ID
            Get
                Return _ID
            End Get
            Set(ByVal value As Guid)
                _ID = value
                ' The index passed here must match the property's Data attribute index, 0 for ID.
                Updated(0)
            End Set
        End Property

        Private _Name As String
        <ZenvaNex.ComponentModel.Edit(True, "广告名称", True, ZenvaNex.ComponentModel.EditTagType.Text, False), _
        Zenvanex.DAL.ComponentModel.Data(2, Zenvanex.DAL.ComponentModel.DataType.First)> _
        Public Property Name() As String Implements IMediaAds.Name
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
                ' Name is column 2.
                Updated(2)
            End Set
        End Property

        Private _Path As String
        <ZenvaNex.ComponentModel.Edit(True, "广告路径", True, ZenvaNex.ComponentModel.EditTagType.Text, False), _
        Zenvanex.DAL.ComponentModel.Data(3, Zenvanex.DAL.ComponentModel.DataType.First)> _
        Public Property Path() As String Implements IMediaAds.Path
            Get
                Return _Path
            End Get
            Set(ByVal value As String)
                _Path = value
                Updated(3)
            End Set
        End Property

        ''' <summary>
        ''' Column 4; the value is kept as a whole number, and the unit is not fixed here.
        ''' </summary>
        Private _ShowTime As Int32
        <ZenvaNex.ComponentModel.Edit(True, "广告播放时长", True, ZenvaNex.ComponentModel.EditTagType.Text, False), _
        Zenvanex.DAL.ComponentModel.Data(4, Zenvanex.DAL.ComponentModel.DataType.First)> _
        Public Property ShowTime() As Int32 Implements IMediaAds.ShowTime
            Get
                Return _ShowTime
            End Get
            Set(ByVal value As Int32)
                _ShowTime = value
                Updated(4)
            End Set
        End Property


        Private _StartDate As DateTime
        <ZenvaNex.ComponentModel.Edit(True, "开始时间", True, ZenvaNex.ComponentModel.EditTagType.Text, False), _
        Zenvanex.DAL.ComponentModel.Data(5, Zenvanex.DAL.ComponentModel.DataType.First)> _
        Public Property StartDate() As DateTime Implements IMediaAds.StartDate
            Get
                Return _StartDate
            End Get
            Set(ByVal value As DateTime)
                _StartDate = value
                Updated(5)
            End Set
        End Property

        Private _EndDate As DateTime
        ''' <summary>
        ''' EndDate uses index 1 although it is declared after StartDate (5); the indexes 0 to 6
        ''' each appear once, in the Data attribute and in the setter alike.
        ''' </summary>
        <ZenvaNex.ComponentModel.Edit(True, "结束时间", True, ZenvaNex.ComponentModel.EditTagType.Text, False), _
        Zenvanex.DAL.ComponentModel.Data(1, Zenvanex.DAL.ComponentModel.DataType.First)> _
        Public Property EndDate() As DateTime Implements IMediaAds.EndDate
            Get
                Return _EndDate
            End Get
            Set(ByVal value As DateTime)
                _EndDate = value
                Updated(1)
            End Set
        End Property

        ''' <summary>
        ''' Column 6; a plain integer code with no checks on its range.
        ''' </summary>
        Private _Type As Int32
        <ZenvaNex.ComponentModel.Edit(True, "广告类型", True, ZenvaNex.ComponentModel.EditTagType.Text, False), _
        Zenvanex.DAL.ComponentModel.Data(6, Zenvanex.DAL.ComponentModel.DataType.First)> _
        Public Property Type() As Int32 Implements IMediaAds.Type
            Get
                Return _Type
            End Get
            Set(ByVal value As Int32)
                _Type = value
                Updated(6)
            End Set
        End Property

#End Region

        Public Sub New()
            ' Runs for every new instance, so two new ads never share an ID unless one is
            ' assigned.
            _ID = System.Guid.NewGuid()
        End Sub

        ''' <summary>
        ''' Matches the seven indexes 0 to 6 used by the properties above.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Int32
            Get
                Return 7
            End Get
        End Property

        Public Overrides ReadOnly Property TableName() As String
            Get
                ' The table that these columns map to.
                Return "DT_Media_Ads"
            End Get
        End Property


    End Class



End Namespace
#End Region

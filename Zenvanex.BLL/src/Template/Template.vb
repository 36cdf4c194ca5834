Imports Zenvanex.Plugins.Service
Imports Zenvanex.Plugins.Service.Enum
Imports Zenvanex.ComponentModel


Namespace Template
    ''' <summary>
    ''' One row of DT_Template. Columns is 10, matching DataAttribute indexes 0 through 9. Each
    ''' setter passes that index to Updated.
    ''' </summary>
    Public Class Template : Inherits DAL.DataBase
        Implements ITemplate

        ''' <summary>
        ''' The count is a fixed literal, not derived from the attributes, so a new property given
        ''' DataAttribute index 10 needs this value raised to 11 by hand to stay consistent.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 10
            End Get
        End Property

        Public Overrides ReadOnly Property TableName() As String
            Get
                ' The table name is a literal, so every instance of this class maps to the same
                ' single table whatever its field values.
                Return "DT_Template"
            End Get
        End Property
        ''' <summary>
        ''' Integer and Boolean backing fields start at 0 and False, and string fields start as
        ''' Nothing, until a setter or loader assigns them.
        ''' </summary>
        Private _ID As Integer
        Private _Name As String
        Private _Type As Boolean
        Private _FileUrl As String
        Private _FileSize As Integer
        Private _Description As String
        ''' <summary>
        ''' Both timestamps default to construction time. UpdateTime changes only when set
        ''' explicitly.
        ''' </summary>
        Private _CreateTime As DateTime = DateTime.Now
        Private _UpdateTime As DateTime = DateTime.Now
        Private _FilePath As String
        Private _FileName As String

        ''' <summary>
        ''' Properties are not declared in DataAttribute index order: CreateTime holds index 1 while
        ''' ID below holds 0. When editing, keep each attribute's index equal to the number its
        ''' setter passes to Updated, because the position in the file is not what links them.
        ''' </summary>
        <DAL.ComponentModel.DataAttribute(1, DAL.ComponentModel.DataType.[String])> _
        <EditAttribute(True, "创建时间", True, EditTagType.Hidden, False)> _
        Public Property CreateTime() As DateTime Implements ITemplate.CreateTime
            Get
                Return _CreateTime
            End Get
            Set(ByVal value As DateTime)
                _CreateTime = value
                ' No setter compares the old value with the new one, so assigning CreateTime its
                ' current value still calls Updated(1).
                Updated(1)
            End Set
        End Property

        <EditAttribute(True, "标签ID", True, EditTagType.Hidden, False)> _
        <DAL.ComponentModel.DataAttribute(0, DAL.ComponentModel.DataType.[Int])> _
        Public Property ID() As Integer Implements ITemplate.ID
            Get
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
                ' ID is stored as given, with no check for zero, negative or repeated values; only
                ' the index 0 mark accompanies it.
                Updated(0)
            End Set
        End Property

        <DAL.ComponentModel.DataAttribute(2, DAL.ComponentModel.DataType.[String])> _
        <EditAttribute(True, "文件大小", True, EditTagType.Hidden, False)> _
        Public Property FileSize() As Integer Implements ITemplate.FileSize
            Get
                Return _FileSize
            End Get
            Set(ByVal value As Integer)
                ' FileSize is an Integer, so the largest size it can hold is 2,147,483,647; a
                ' larger value cannot be assigned to it without an overflow.
                _FileSize = value
                Updated(2)
            End Set
        End Property

        <DAL.ComponentModel.DataAttribute(3, DAL.ComponentModel.DataType.[String])> _
        <EditAttribute(True, "标签名称", True, EditTagType.Hidden, False)> _
        Public Property Name() As String Implements ITemplate.Name
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
                ' Name, like the other string setters, accepts Nothing or an empty string and
                ' still marks its index, here 3.
                Updated(3)
            End Set
        End Property
        <DAL.ComponentModel.DataAttribute(4, DAL.ComponentModel.DataType.[String])> _
        <EditAttribute(True, "文件路径", True, EditTagType.Hidden, False)> _
        Public Property FileUrl() As String Implements ITemplate.FileUrl
            Get
                Return _FileUrl
            End Get
            Set(ByVal value As String)
                _FileUrl = value
                Updated(4)
            End Set
        End Property

        <DAL.ComponentModel.DataAttribute(5, DAL.ComponentModel.DataType.[String])> _
        <EditAttribute(True, "创建时间", True, EditTagType.Hidden, False)> _
        Public Property Description() As String Implements ITemplate.Description
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
                Updated(5)
            End Set
        End Property

        <DAL.ComponentModel.DataAttribute(6, DAL.ComponentModel.DataType.[String])> _
        <EditAttribute(True, "模板描述", True, EditTagType.Hidden, False)> _
        Public Property Type() As Boolean Implements ITemplate.Type
            Get
                Return _Type
            End Get
            Set(ByVal value As Boolean)
                ' Type is a Boolean, so it carries exactly two states; assigning False on a new
                ' instance still calls Updated(6) even though the field was already False.
                _Type = value
                Updated(6)
            End Set
        End Property

        <EditAttribute(True, "更新时间", True, EditTagType.Hidden, False)> _
        <DAL.ComponentModel.DataAttribute(7, DAL.ComponentModel.DataType.[String])> _
        Public Property UpdateTime() As DateTime Implements ITemplate.UpdateTime
            Get
                Return _UpdateTime
            End Get
            Set(ByVal value As DateTime)
                _UpdateTime = value
                ' Other setters never touch _UpdateTime. For example, setting Name and then
                ' FileUrl marks indexes 3 and 4 only, and UpdateTime keeps its construction-time
                ' value unless the caller also assigns it here.
                Updated(7)
            End Set
        End Property

        <EditAttribute(True, "生成文件路径", True, EditTagType.Hidden, False)> _
        <DAL.ComponentModel.DataAttribute(8, DAL.ComponentModel.DataType.[String])> _
        Public Property FileName() As String Implements ITemplate.FileName
            Get
                Return _FileName
            End Get
            Set(ByVal value As String)
                ' The backing fields are declared as _FilePath and then _FileName. The indexes
                ' follow the properties instead, with FileName at 8 and FilePath at 9.
                _FileName = value
                Updated(8)
            End Set
        End Property

        <DAL.ComponentModel.DataAttribute(9, DAL.ComponentModel.DataType.[String])> _
        <EditAttribute(True, "生成文件名称", True, EditTagType.Hidden, False)> _
        Public Property FilePath() As String Implements ITemplate.FilePath
            Get
                Return _FilePath
            End Get
            Set(ByVal value As String)
                _FilePath = value
                ' Index 9 is the highest in use, so indexes 0 through 9 are the ten that Columns
                ' counts.
                Updated(9)
            End Set
        End Property
    End Class

End Namespace

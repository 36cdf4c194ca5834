''' <summary>
''' 可以缓存的实例接口
''' </summary>
''' <remarks>
''' 实现该接口的类可以放入全局变量进行缓存，并且可以按照一定的规则从Web.config中获取。同时内部要自定义静态变量值存储指向Application所存储的该实例的引用。
''' </remarks>
Public Interface ICacheInstance
    ReadOnly Property CacheName() As String
End Interface

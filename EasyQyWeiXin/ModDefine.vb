#Region "接收事件 Event Enums"
''' <summary>
''' 事件类型
''' </summary>
Public Enum EventEnum
    ''' <summary>
    ''' 订阅
    ''' </summary>
    subscribe
    ''' <summary>
    ''' 取消订阅
    ''' </summary>
    unsubscribe
    ''' <summary>
    '''  用户已关注时的事件推送
    ''' </summary>
    SCAN
    ''' <summary>
    ''' 上报地理位置
    ''' </summary>
    LOCATION
    ''' <summary>
    ''' 点击菜单拉取消息
    ''' </summary>
    CLICK
    ''' <summary>
    ''' 点击菜单跳转链接
    ''' </summary>
    ''' <remarks>点击菜单跳转链接时的事件推送</remarks>
    VIEW


End Enum
#End Region

''' <summary>
''' Separate from EventEnum and has a single member.
''' </summary>
Public Enum EventTypeEnum
    ''' <summary>
    ''' 0 is also the default of any field of this enum type, so an unassigned value reads as
    ''' subscript. A new member added later would not change what existing zero values mean.
    ''' </summary>
    subscript = 0
End Enum


''' <summary>
''' 请求消息类型
''' </summary>
Public Enum RequestMsgTypeEnum
    ''' <summary>
    ''' 请求消息基类属性
    ''' </summary>
    [event]
    ''' <summary>
    ''' 文本消息属性
    ''' </summary>
    text
    ''' <summary>
    ''' 查看图片
    ''' </summary>
    image
    ''' <summary>
    ''' 上报地理位置
    ''' </summary>
    location
    ''' <summary>
    ''' 分享链接
    ''' </summary>
    link
    ''' <summary>
    ''' 语音
    ''' </summary>
    voice
    ''' <summary>
    ''' 视频
    ''' </summary>
    video
End Enum

''' <summary>
''' 回复消息类型
''' </summary>
Public Enum ResponseMsgTypeEnum
    ''' <summary>
    '''  文本消息,
    ''' </summary>
    text = 0
    ''' <summary>
    ''' image = 1
    ''' </summary>
    image
    ''' <summary>
    '''  voice = 2
    ''' </summary>
    voice
    ''' <summary>
    '''  video = 3
    ''' </summary>
    video
    ''' <summary>
    '''  图文消息（news）
    ''' </summary>
    [news] = 5
    ''' <summary>
    '''  图文消息（mpnews）
    ''' </summary>
    mpnews
End Enum

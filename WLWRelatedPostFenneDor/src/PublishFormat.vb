''' <summary>
''' Names the ways a post can be published, with Unknown first.
''' </summary>
Public Enum PublishFormat
    Unknown
    MetaWebLogAPI
    CommunityServerViaMetaWebLogAPI
End Enum

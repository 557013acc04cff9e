Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Type of a cache entry
    ''' </summary>
    <Flags()>
    Public Enum EntryType
        ''' <summary>
        ''' Zero is the default and means no flag. HasFlag(Unknown) is true for every value.
        ''' </summary>
        Unknown = 0

        ''' <summary>
        ''' Normal cache entry.
        ''' </summary>
        Normal = &H1

        ''' <summary>
        ''' Entries that are exempt from cleanup. See ChangeUrlCacheEntryStickyBit for
        '''  information about resetting this attribute.
        ''' </summary>
        Sticky = &H4

        ''' <summary>
        ''' Content has been modified since download.
        ''' </summary>
        Edited = &H8

        ''' <summary>
        ''' TrackOffline property in the cache entry structure
        ''' </summary>
        TrackOffline = &H10

        ''' <summary>
        ''' TrackOnline property in the cache entry structure.
        ''' </summary>
        TrackOnline = &H20

        ''' <summary>
        ''' File consists of data retrieved from multiple sources
        '''  (usually two) that can be retrieved separately. For example, a
        '''  file with some data already retrieved, but with a portion of the
        '''  data remaining on the server.
        ''' </summary>
        Sparse = &H10000

        ''' <summary>
        ''' A cookie.
        ''' </summary>
        Cookie = &H100000

        ''' <summary>
        ''' URL history entry.
        ''' </summary>
        UrlHistory = &H200000
    End Enum
End Namespace

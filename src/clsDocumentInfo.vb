''' <summary>
''' Holds one document's details. Every value, the page count included, is a String, and an unset
''' property returns Nothing.
''' </summary>
Public Class clsDocumentInfo

    ''' <summary>
    ''' Each field backs exactly one property below with no validation, trimming or defaulting, so a
    ''' caller gets back exactly what it assigned, Nothing or an empty string included.
    ''' </summary>
    Private m_strDocTitle As String
    Private m_strFilename As String
    Private m_strP As String
    ''' <summary>
    ''' A value such as "12 pages" is accepted here and only fails when a caller converts it.
    ''' </summary>
    Private m_strNumPages As String
    Private m_strAuthor As String
    Private m_strSubject As String
    Private m_strIndex As String
    Private m_strNodeKey As String

    ''' <summary>
    ''' Friend scope limits every property to code in the same assembly.
    ''' </summary>
    Friend Property DocTitle() As String
        Get
            Return m_strDocTitle
        End Get
        Set(ByVal value As String)
            m_strDocTitle = value
        End Set
    End Property
    Friend Property DocFilename() As String
        Get
            ' Returns the filename text only; nothing here checks that the file exists or that the
            ' name is a valid path.
            Return m_strFilename
        End Get
        Set(ByVal value As String)
            m_strFilename = value
        End Set
    End Property
    Friend Property DocP() As String
        Get
            Return m_strP
        End Get
        Set(ByVal value As String)
            m_strP = value
        End Set
    End Property
    Friend Property DocAuthor() As String
        Get
            Return m_strAuthor
        End Get
        Set(ByVal value As String)
            m_strAuthor = value
        End Set
    End Property
    Friend Property DocSubject() As String
        Get
            Return m_strSubject
        End Get
        Set(ByVal value As String)
            m_strSubject = value
        End Set
    End Property
    Friend Property DocIndex() As String
        Get
            ' Compared as text, "10" sorts before "9", so numeric ordering needs a conversion
            ' first.
            Return m_strIndex
        End Get
        Set(ByVal value As String)
            m_strIndex = value
        End Set
    End Property
    ''' <summary>
    ''' The page count is text, so any numeric use needs a conversion by the caller.
    ''' </summary>
    Friend Property DocNumPages() As String
        Get
            Return m_strNumPages
        End Get
        Set(ByVal value As String)
            m_strNumPages = value
        End Set
    End Property
    Friend Property DocNodeKey() As String
        Get
            Return m_strNodeKey
        End Get
        Set(ByVal value As String)
            ' Nothing ties this key to the other values or keeps it unique across instances.
            m_strNodeKey = value
        End Set
    End Property

End Class

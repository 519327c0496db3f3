Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Imports Evriria.Solrorel.Design.Projects

#Region "Portal Transfers"
''' <summary>
''' Keeps the list of recently used transfer files as ProjectHeader entries, newest first, with
''' no two entries sharing a ProjectPath. Add is the only way entries come in: it drops any
''' entry with the same path and inserts the new one at index 0. Load reads the list from XML
''' and Save writes it back. Only the items are serialized, so the schema path is not stored;
''' Load takes it as an argument and PortalTransferItem hands it to each PortalTransfer it
''' builds.
''' </summary>
Public Class PortalTransfers
    Inherits System.Collections.CollectionBase

    Private _transferSchemaPath As String


#Region "TransferSchemaPath Property"

    '*****************************************
    '* TransferSchemaPath - 
    '*****************************************
    Public Property TransferSchemaPath() As String
        Get
            Return _transferSchemaPath
        End Get
        Set(Value As String)
            _transferSchemaPath = Value
        End Set
    End Property

#End Region

#Region "Indexer"

    Default Public ReadOnly Property Item(ByVal index As Integer) As ProjectHeader
        Get
            Return CType(List.Item(index), ProjectHeader)
        End Get
    End Property

#End Region

#Region "Add Overload Routine"

    '*****************************************
    ' Add(value)
    '*****************************************
    Public Function Add(ByVal value As ProjectHeader) As Integer

        ' Only the first matching path is removed. The loop exits straight after Remove, so
        ' the enumerator never moves on over the changed list. For example, with B, A, C
        ' present, adding A gives A, B, C.
        For Each header As ProjectHeader In Me
            If header.ProjectPath = value.ProjectPath Then
                List.Remove(header)
                Exit For
            End If
        Next

        List.Insert(0, value)

        ' The return value is always 0, the index where the new entry now sits.
        Return 0

    End Function

#End Region

#Region "PortalTransfer(index) - "

    '*********************************************************
    '* PortalTransferPath(index) - 
    '*********************************************************
    Public ReadOnly Property PortalTransferPath(ByVal index As Integer) As String

        Get
            Return Item(index).ProjectPath
        End Get

    End Property

    '*********************************************************
    '* PortalTransfer(index) - 
    '*********************************************************
    Public ReadOnly Property PortalTransferItem(ByVal index As Integer) As PortalTransfer

        Get
            Dim transferPath As String = Item(index).ProjectPath
            ' A new PortalTransfer is built on every read. Two reads of the same index
            ' therefore give separate objects, and changes to one are not seen through the
            ' other.
            Dim transfer As PortalTransfer = New PortalTransfer(transferPath, _transferSchemaPath)

            Return transfer
        End Get

    End Property

#End Region

#Region "Load Routine"

    Public Sub Load(ByVal portalTransfersPath As String, ByVal transferSchemaPath As String)

        _transferSchemaPath = transferSchemaPath

        ' A missing file leaves the list as it was, but the schema path has already been
        ' stored above.
        If File.Exists(portalTransfersPath) = True Then

            Dim stream As FileStream = New FileStream(portalTransfersPath,
                                                      FileMode.Open,
                                                      FileAccess.Read,
                                                      FileShare.Read)

            Dim serializer As XmlSerializer = New XmlSerializer(GetType(PortalTransfers))

            Dim readerSettings As XmlReaderSettings = New XmlReaderSettings()
            readerSettings.DtdProcessing = DtdProcessing.Prohibit
            readerSettings.XmlResolver = Nothing

            ' XmlSerializer fills a collection by calling Add for each element. File entries
            ' A, B, C therefore arrive here as C, B, A, with duplicate paths already removed.
            Dim loadedTransfers As PortalTransfers = Nothing
            Try
                loadedTransfers = CType(serializer.Deserialize(XmlReader.Create(stream, readerSettings)), PortalTransfers)
            Finally
                stream.Close()
            End Try

            ' Adding them again at the front reverses them back, so A, B, C end up in file
            ' order. They sit ahead of any entries already present and replace entries that
            ' share their path.
            For Each header As ProjectHeader In loadedTransfers
                Me.Add(header)
            Next


        End If

    End Sub

#End Region

#Region "Save Routine"

    '*****************************************
    ' Save(portalTransfersPath)
    '*****************************************
    Public Sub Save(ByVal portalTransfersPath As String)

        ' FileMode.Create truncates an existing file, so the whole list is rewritten on every
        ' save.
        Dim stream As FileStream = New FileStream(portalTransfersPath,
                                                  FileMode.Create,
                                                  FileAccess.Write,
                                                  FileShare.None)

        Dim serializer As XmlSerializer = New XmlSerializer(GetType(PortalTransfers))

        Try
            serializer.Serialize(stream, Me)
        Finally
            stream.Close()
        End Try

    End Sub

#End Region

End Class
#End Region

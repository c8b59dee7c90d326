' Stand-in for the point-of-sale system's POSInventoryPOROModule library, which cannot be had here.
' Only the members that FrameMenu calls. The document types of each transfer group come from the
' stand-in's own table TransferGroupDocumentType (TransferGroupDocumentType.sql beside this file).
Namespace POSInventoryPOROModule
    Public Class DocumentTypeFromTransferGroup_Data
        Public Property DocumentTypeID As Integer
        Public Property DocumentTypeName As String
    End Class

    Public Class POSInventoryPOROModule
        Private objDB As POSControl.CDBUtil
        Private objCnn As MySql.Data.MySqlClient.MySqlConnection
        Private staffId, inventoryId, langId As Integer

        Public Sub New(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffId As Integer, ByVal inventoryId As Integer, ByVal langId As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
            Me.staffId = staffId
            Me.inventoryId = inventoryId
            Me.langId = langId
        End Sub

        ' TransferGroupID: 1 = request, 2 = transfer, 3 = receive from transfer, 4 = prepare
        Public Function TransferGroup_ListAllTransferGroupDocument(ByVal requestDocTypeList As List(Of DocumentTypeFromTransferGroup_Data), ByVal transDocTypeList As List(Of DocumentTypeFromTransferGroup_Data),
                                                                   ByVal roDocTypeList As List(Of DocumentTypeFromTransferGroup_Data), ByVal prepareDocTypeList As List(Of DocumentTypeFromTransferGroup_Data), ByRef errMsg As String) As Boolean
            Dim groupLists() As List(Of DocumentTypeFromTransferGroup_Data) = {requestDocTypeList, transDocTypeList, roDocTypeList, prepareDocTypeList}
            Try
                Dim cmd As New MySql.Data.MySqlClient.MySqlCommand("SELECT TransferGroupID, DocumentTypeID, DocumentTypeName FROM TransferGroupDocumentType WHERE LangID=@LangID ORDER BY TransferGroupID, DocumentTypeID", objCnn)
                cmd.Parameters.AddWithValue("@LangID", langId)
                Dim dt As New DataTable
                Dim adapter As New MySql.Data.MySqlClient.MySqlDataAdapter(cmd)
                adapter.Fill(dt)
                For Each row As DataRow In dt.Rows
                    Dim docType As New DocumentTypeFromTransferGroup_Data
                    docType.DocumentTypeID = row("DocumentTypeID")
                    docType.DocumentTypeName = row("DocumentTypeName")
                    groupLists(row("TransferGroupID") - 1).Add(docType)
                Next
                Return True
            Catch ex As Exception
                errMsg = ex.Message
                Return False
            End Try
        End Function
    End Class
End Namespace

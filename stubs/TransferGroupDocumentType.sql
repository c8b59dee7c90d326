-- The stand-in POSInventoryPOROModule's own table: the document types of each transfer group
-- (1 = request, 2 = transfer, 3 = receive from transfer, 4 = prepare), named in each language.
CREATE TABLE TransferGroupDocumentType (
    TransferGroupID INT NOT NULL,
    DocumentTypeID INT NOT NULL,
    LangID INT NOT NULL,
    DocumentTypeName VARCHAR(100) NOT NULL,
    PRIMARY KEY (TransferGroupID, DocumentTypeID, LangID)
);

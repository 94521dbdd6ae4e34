-- Stock card database: materials, document types and their groups, documents and their lines
CREATE TABLE IF NOT EXISTS Materials (
    MaterialID INT AUTO_INCREMENT PRIMARY KEY,
    MaterialCode VARCHAR(50) NOT NULL,
    MaterialName VARCHAR(200) NOT NULL,
    UnitName VARCHAR(50) NOT NULL
);

CREATE TABLE IF NOT EXISTS DocumentTypeGroup (
    DocumentTypeGroupID INT PRIMARY KEY,
    DocumentTypeGroupName VARCHAR(100) NOT NULL
);

-- MovementInStock: 1 puts stock in, -1 takes it out
CREATE TABLE IF NOT EXISTS DocumentType (
    DocumentTypeID INT PRIMARY KEY,
    DocumentTypeName VARCHAR(100) NOT NULL,
    DocumentTypeGroupID INT NOT NULL REFERENCES DocumentTypeGroup (DocumentTypeGroupID),
    MovementInStock TINYINT NOT NULL
);

CREATE TABLE IF NOT EXISTS Document (
    DocumentID INT AUTO_INCREMENT PRIMARY KEY,
    DocumentNumber VARCHAR(50) NOT NULL,
    DocumentDate DATE NOT NULL,
    DocumentTypeID INT NOT NULL REFERENCES DocumentType (DocumentTypeID),
    InventoryID INT NOT NULL
);

CREATE TABLE IF NOT EXISTS DocDetail (
    DocDetailID INT AUTO_INCREMENT PRIMARY KEY,
    DocumentID INT NOT NULL REFERENCES Document (DocumentID),
    MaterialID INT NOT NULL REFERENCES Materials (MaterialID),
    Amount DECIMAL(18, 2) NOT NULL,
    INDEX (MaterialID)
);

INSERT IGNORE INTO DocumentTypeGroup (DocumentTypeGroupID, DocumentTypeGroupName) VALUES
    (1, 'Receipt'), (2, 'Issue'), (3, 'Transfer'), (4, 'Adjustment');

INSERT IGNORE INTO DocumentType (DocumentTypeID, DocumentTypeName, DocumentTypeGroupID, MovementInStock) VALUES
    (1, 'Receive', 1, 1), (2, 'Return to Vendor', 1, -1), (3, 'Transfer Out', 3, -1), (4, 'Transfer In', 3, 1),
    (5, 'Issue', 2, -1), (6, 'Adjust In', 4, 1), (7, 'Adjust Out', 4, -1);

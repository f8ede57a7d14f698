-- Schema of the program's database (SQLite, read through the OleDb stand-in in stubs/).
-- The build makes an empty Facturas.mdb from it; AbrirBaseDatos seeds the default rows.
PRAGMA foreign_keys = OFF;

CREATE TABLE Empresa (
  Emp_Id    INTEGER PRIMARY KEY AUTOINCREMENT,
  Nombre    VARCHAR(50) COLLATE NOCASE,
  Direccion VARCHAR(50) COLLATE NOCASE,
  CodPostal VARCHAR(5),
  Poblacion VARCHAR(30) COLLATE NOCASE,
  Provincia VARCHAR(30) COLLATE NOCASE,
  NIF       VARCHAR(10) COLLATE NOCASE,
  Telefono1 VARCHAR(12),
  Telefono2 VARCHAR(12),
  WWW       VARCHAR(50),
  Email     VARCHAR(50),
  Banco     VARCHAR(15) COLLATE NOCASE,
  BIC       VARCHAR(11),
  IBAN      VARCHAR(34)
);

CREATE TABLE FP (
  FP_Id  INTEGER PRIMARY KEY AUTOINCREMENT,
  Nombre VARCHAR(20) COLLATE NOCASE,
  Plazos INT,
  PDias  INT,
  MDias  INT,
  DM     VARCHAR(1)
);

CREATE TABLE Iva (
  Iva_Id INTEGER PRIMARY KEY AUTOINCREMENT,
  Nombre VARCHAR(25) COLLATE NOCASE,
  Iva    DOUBLE,
  Rec    DOUBLE
);

CREATE TABLE RIva (
  RIva_Id INTEGER PRIMARY KEY,
  Nombre  VARCHAR(50) COLLATE NOCASE
);

CREATE TABLE EstRec (
  ER_Id  INTEGER PRIMARY KEY,
  Nombre VARCHAR(50) COLLATE NOCASE
);

CREATE TABLE Familias (
  Fam_Id INTEGER PRIMARY KEY AUTOINCREMENT,
  Nombre VARCHAR(4) COLLATE NOCASE,
  Nemo   VARCHAR(2)
);

CREATE TABLE Productos (
  Prod_Id  INTEGER PRIMARY KEY AUTOINCREMENT,
  Codigo   VARCHAR(9) COLLATE NOCASE,
  Nombre   VARCHAR(50) COLLATE NOCASE,
  Unidades DOUBLE,
  Precio   DOUBLE,
  Dto      DOUBLE,
  Iva_Id   INT REFERENCES Iva(Iva_Id),
  Fam_Id   INT REFERENCES Familias(Fam_Id)
);

CREATE TABLE Clientes (
  Cl_Id       INTEGER PRIMARY KEY AUTOINCREMENT,
  Codigo      VARCHAR(9) COLLATE NOCASE,
  Nombre      VARCHAR(50) COLLATE NOCASE,
  Direccion   VARCHAR(50) COLLATE NOCASE,
  CodPostal   VARCHAR(5),
  Poblacion   VARCHAR(30) COLLATE NOCASE,
  Provincia   VARCHAR(30) COLLATE NOCASE,
  NIF         VARCHAR(10) COLLATE NOCASE,
  Telefono1   VARCHAR(12),
  Telefono2   VARCHAR(12),
  WWW         VARCHAR(50),
  Email       VARCHAR(50),
  FP_Id       INT REFERENCES FP(FP_Id),
  RIva_Id     INT REFERENCES RIva(RIva_Id),
  Banco       VARCHAR(15) COLLATE NOCASE,
  BIC         VARCHAR(11),
  IBAN        VARCHAR(34),
  ObservInt   VARCHAR(255),
  ObservAlb   VARCHAR(255),
  ObservFra   VARCHAR(255),
  ImpAlbValor BOOLEAN DEFAULT 0
);

CREATE TABLE Facturas (
  Fra_Id        INTEGER PRIMARY KEY AUTOINCREMENT,
  Numero        INT,
  Fecha         DATETIME,
  Cl_Id         INT REFERENCES Clientes(Cl_Id),
  Base          DOUBLE,
  IVA           DOUBLE,
  CuotaIVA      DOUBLE,
  Importe       DOUBLE,
  FP_Id         INT REFERENCES FP(FP_Id),
  RIva_Id       INT REFERENCES RIva(RIva_Id),
  ObservFra     VARCHAR(255),
  ObservFraImpr VARCHAR(255),
  Sel           BOOLEAN DEFAULT 0,
  Impr          BOOLEAN DEFAULT 0
);

CREATE TABLE Albaranes (
  Alb_Id        INTEGER PRIMARY KEY AUTOINCREMENT,
  Numero        INT,
  Fecha         DATETIME,
  Cl_Id         INT REFERENCES Clientes(Cl_Id),
  Base          DOUBLE,
  IVA           DOUBLE,
  CuotaIVA      DOUBLE,
  Importe       DOUBLE,
  FP_Id         INT REFERENCES FP(FP_Id),
  RIva_Id       INT REFERENCES RIva(RIva_Id),
  ObservAlb     VARCHAR(255),
  ObservAlbImpr VARCHAR(255),
  ObservFra     VARCHAR(255),
  FraNum        INT DEFAULT 0,
  Sel           BOOLEAN DEFAULT 0,
  Impr          BOOLEAN DEFAULT 0
);

CREATE TABLE Detalles (
  Det_Id   INTEGER PRIMARY KEY AUTOINCREMENT,
  Alb_Id   INT REFERENCES Albaranes(Alb_Id),
  Fra_Id   INT REFERENCES Facturas(Fra_Id),
  LineaAlb INT,
  LineaFra INT,
  Doc      VARCHAR(1),
  Fam_Id   INT REFERENCES Familias(Fam_Id),
  Prod_Id  INT REFERENCES Productos(Prod_Id),
  Concepto VARCHAR(50),
  Unidades DOUBLE,
  Precio   DOUBLE,
  Dto      DOUBLE,
  Importe  DOUBLE,
  Iva_Id   INT REFERENCES Iva(Iva_Id)
);

CREATE TABLE Recibos (
  Rec_Id  INTEGER PRIMARY KEY AUTOINCREMENT,
  Numero  VARCHAR(20),
  Cl_Id   INT REFERENCES Clientes(Cl_Id),
  Fra_Id  INT REFERENCES Facturas(Fra_Id),
  Importe DOUBLE,
  Lugar   VARCHAR(30),
  Fecha   DATETIME,
  Vto     DATETIME,
  NPlazo  SMALLINT,
  TPlazo  SMALLINT,
  Sel     BOOLEAN DEFAULT 0,
  Impr    BOOLEAN DEFAULT 0,
  ER_Id   INT DEFAULT 1 REFERENCES EstRec(ER_Id),
  Obs     VARCHAR(255)
);

CREATE TABLE CFra (
  CFra_Id INTEGER PRIMARY KEY AUTOINCREMENT,
  Nombre  VARCHAR(50) COLLATE NOCASE,
  Doc     VARCHAR(1)
);

CREATE TABLE CDFra (
  CDFra_Id INTEGER PRIMARY KEY AUTOINCREMENT,
  CFra_Id  INT REFERENCES CFra(CFra_Id),
  Linea    INT,
  Doc      VARCHAR(1),
  Pos      INT,
  Fam_Id   INT REFERENCES Familias(Fam_Id),
  Prod_Id  INT REFERENCES Productos(Prod_Id),
  Concepto VARCHAR(50),
  Unidades DOUBLE,
  Precio   DOUBLE,
  Dto      DOUBLE,
  Importe  DOUBLE,
  Iva_Id   INT REFERENCES Iva(Iva_Id)
);

CREATE INDEX ixAlbaranes_Numero ON Albaranes(Numero);
CREATE INDEX ixAlbaranes_FraNum ON Albaranes(FraNum);
CREATE INDEX ixFacturas_Numero  ON Facturas(Numero);
CREATE INDEX ixDetalles_Alb_Id  ON Detalles(Alb_Id);
CREATE INDEX ixDetalles_Fra_Id  ON Detalles(Fra_Id);
CREATE INDEX ixRecibos_Fra_Id   ON Recibos(Fra_Id);
CREATE INDEX ixCDFra_CFra_Id    ON CDFra(CFra_Id);

-- Jet Yes/No never holds NULL; the builders insert explicit NULLs, so DEFAULT alone is not enough.
CREATE TRIGGER trAlbaranes_ins AFTER INSERT ON Albaranes BEGIN
  UPDATE Albaranes SET Sel = COALESCE(Sel,0), Impr = COALESCE(Impr,0), FraNum = COALESCE(FraNum,0) WHERE Alb_Id = NEW.Alb_Id;
END;
CREATE TRIGGER trAlbaranes_upd AFTER UPDATE OF Sel, Impr, FraNum ON Albaranes
  WHEN NEW.Sel IS NULL OR NEW.Impr IS NULL OR NEW.FraNum IS NULL BEGIN
  UPDATE Albaranes SET Sel = COALESCE(Sel,0), Impr = COALESCE(Impr,0), FraNum = COALESCE(FraNum,0) WHERE Alb_Id = NEW.Alb_Id;
END;
CREATE TRIGGER trFacturas_ins AFTER INSERT ON Facturas BEGIN
  UPDATE Facturas SET Sel = COALESCE(Sel,0), Impr = COALESCE(Impr,0) WHERE Fra_Id = NEW.Fra_Id;
END;
CREATE TRIGGER trFacturas_upd AFTER UPDATE OF Sel, Impr ON Facturas
  WHEN NEW.Sel IS NULL OR NEW.Impr IS NULL BEGIN
  UPDATE Facturas SET Sel = COALESCE(Sel,0), Impr = COALESCE(Impr,0) WHERE Fra_Id = NEW.Fra_Id;
END;
CREATE TRIGGER trRecibos_ins AFTER INSERT ON Recibos BEGIN
  UPDATE Recibos SET Sel = COALESCE(Sel,0), Impr = COALESCE(Impr,0), ER_Id = COALESCE(ER_Id,1) WHERE Rec_Id = NEW.Rec_Id;
END;
CREATE TRIGGER trRecibos_upd AFTER UPDATE OF Sel, Impr ON Recibos
  WHEN NEW.Sel IS NULL OR NEW.Impr IS NULL BEGIN
  UPDATE Recibos SET Sel = COALESCE(Sel,0), Impr = COALESCE(Impr,0) WHERE Rec_Id = NEW.Rec_Id;
END;
CREATE TRIGGER trClientes_ins AFTER INSERT ON Clientes WHEN NEW.ImpAlbValor IS NULL BEGIN
  UPDATE Clientes SET ImpAlbValor = 0 WHERE Cl_Id = NEW.Cl_Id;
END;

-- Rows the code reads and never writes.
INSERT INTO RIva (RIva_Id, Nombre) VALUES (1, 'Normal');
INSERT INTO RIva (RIva_Id, Nombre) VALUES (2, 'Recargo de Equivalencia');
INSERT INTO RIva (RIva_Id, Nombre) VALUES (3, 'Exento');
INSERT INTO EstRec (ER_Id, Nombre) VALUES (1, 'Pendiente');
INSERT INTO EstRec (ER_Id, Nombre) VALUES (2, 'Cobrado');

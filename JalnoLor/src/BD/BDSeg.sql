-- BDSeg: seguridad (usuarios, opciones por usuario y sistema, vector de años por sistema).
-- SegAnos_Vector guarda 4 posiciones (el año) por sistema; la interfase es el sistema 15 (posiciones 57-60).
CREATE TABLE SegUsuarios (SegUsuarios_ClaveUsuario char(4) NOT NULL PRIMARY KEY, SegUsuarios_NombreUsuario char(80), SegUsuarios_NombreCorto char(20), SegUsuarios_StatusActivo char(1), SegUsuarios_Password char(20))
GO
CREATE TABLE SegOpciones (SegOpciones_ClaveUsuarioSistema char(6) NOT NULL PRIMARY KEY, SegOpciones_Nombre char(80), SegOpciones_Vector char(200))
GO
CREATE TABLE SegAnos (SegAnos_Clave char(4) NOT NULL PRIMARY KEY, SegAnos_Vector char(200))
GO
INSERT INTO SegAnos (SegAnos_Clave, SegAnos_Vector) VALUES ('0001', '20262026202620262026202620262026202620262026202620262026202620262026202620262026202620262026202620262026202620262026202620262026202620262026202620262026202620262026202620262026202620262026202620262026')
GO

-- Reference rows that the code expects to find.
GO
-- Mail goes to the SMTP stand-in on this machine; DEFGERAIS positions 50-57 turn the lawyers'
-- notice mails on; 49 and 74 (directory logins) are off (db/example.sql turns 49 on).
INSERT INTO ESCRITOR (NOME, DES) VALUES ('MAIL_SERVER', '127.0.0.1')
GO
INSERT INTO ESCRITOR (NOME, DES) VALUES ('DEFGERAIS', '000000000000000000000000000000000000000000000000011111111000000000000000000000000000000000000000000000000000000000000000')
GO
-- Injunction states; 10001 is the state an export gives its cases.
INSERT INTO T_INJUNCAOESTADO (ID_T_INJUNCAOESTADO, DES) VALUES (10001, 'Exportada')
INSERT INTO T_INJUNCAOESTADO (ID_T_INJUNCAOESTADO, DES) VALUES (10002, 'Aceite pelo tribunal')
INSERT INTO T_INJUNCAOESTADO (ID_T_INJUNCAOESTADO, DES) VALUES (10003, 'Recusada')
GO
-- The certificate of this billing software, which the SAF-T 1.04 header names when the period's
-- documents carry none.
INSERT INTO CERTIFICADOS (ID_CERTIFICADO, EMPPRODNIF, CERTIFICATENUMBER, EMPPRODNAME, APPNAME) VALUES (1, '000000000', '0000', 'Selnefen', 'Milevex')
GO

-- Reference rows that the code expects to find.
GO
-- Mail goes to the SMTP stand-in on this machine; DEFGERAIS positions 50-57 turn the lawyers'
-- notice mails on.
INSERT INTO ESCRITOR (NOME, DES) VALUES ('MAIL_SERVER', '127.0.0.1')
GO
INSERT INTO ESCRITOR (NOME, DES) VALUES ('DEFGERAIS', '0000000000000000000000000000000000000000000000000111111110000000')
GO

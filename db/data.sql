-- Reference rows that the code expects to find.
GO

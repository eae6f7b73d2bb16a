' Holds four private string fields and no other members.
Imports System.Data.SqlClient


Public Class clsConc
    '--declaração variaveis globais

    Private ConcelhoTEMP As String
    Private ConcelhoID As String
    Private DistritoID As String
    Private CodigoConc As String

End Class

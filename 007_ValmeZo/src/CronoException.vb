Imports Sydadex.Sql.CoreModule
Imports Sydadex.Sql
Imports System.Net.Mail

' Declares the contract for sending a prepared MailMessage.
Imports System.Net.Mail

Public Interface IAmazonSimpleMailAction
    Sub SendMail(mail As MailMessage)
End Interface

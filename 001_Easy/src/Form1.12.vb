' Adds to Form1 an enumeration that tells a 32-bit system from a 64-bit one.
Imports System.Net.Mail
Imports AxWMPLib
Imports S22.Imap
Imports OpenPop.Common

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Enum OSType
        Is32Bit
        Is64Bit
    End Enum

End Class

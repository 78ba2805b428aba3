Option Strict On
Option Explicit On 
Imports System.Net

''' <summary>
''' Holds one user's record (numeric ID, registration status, login name, host name, IP address and
''' preferences), each as a read/write property over a private backing field with no checks.
''' </summary>
Friend Class UserInfo
    Friend Property userID() As Integer
        Get
            Return mUserID
        End Get
        Set(ByVal value As Integer)
            mUserID = value
        End Set
    End Property

    Friend Property regStat() As Integer
        Get
            Return mRegStat
        End Get
        Set(ByVal value As Integer)
            mRegStat = value
        End Set
    End Property

    Friend Property loginName() As String
        Get
            Return mLoginName
        End Get
        Set(ByVal value As String)
            mLoginName = value
        End Set
    End Property

    Friend Property hostName() As String
        Get
            Return mHostName
        End Get
        Set(ByVal value As String)
            mHostName = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the IPAddress reference exactly as given, with no parsing or validation, so it reads
    ''' Nothing until assigned.
    ''' </summary>
    Friend Property userIP() As IPAddress
        Get
            Return mUserIP
        End Get
        Set(ByVal value As IPAddress)
            mUserIP = value
        End Set
    End Property

    Friend Property userPrefs() As Preferences
        Get
            Return mUserPrefs
        End Get
        Set(ByVal value As Preferences)
            mUserPrefs = value
        End Set
    End Property

    ''' <summary>
    ''' The backing fields start at the language defaults: zero for the integers and Nothing for the
    ''' strings, address and preferences.
    ''' </summary>
    Private mUserID As Integer
    Private mRegStat As Integer
    Private mLoginName As String
    Private mHostName As String
    Private mUserIP As IPAddress
    Private mUserPrefs As Preferences
End Class

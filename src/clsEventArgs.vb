Option Strict On
Option Explicit On 
''' <summary>
''' Request kinds take odd values and the matching responses the next even value; zero is Unknown.
''' </summary>
Friend Enum MessageType
    Unknown = 0
    LoginRequest = 1
    LoginResponse = 2
    SendRequest = 3
    SendResponse = 4
    OnlineListRequest = 5
    OnlineListResponse = 6
    ListUpdateRequest = 7
    ListUpdateResponse = 8
    ConfigUpdateRequest = 9
    ConfigUpdateResponse = 10
End Enum

''' <summary>
''' Outcome codes, with zero as Unknown.
''' </summary>
Friend Enum ResultType
    Unknown = 0
    Accept = 1
    Reject = 2
    Invalid = 3
    Receive = 4
    Offline = 5
    Err = 6
End Enum

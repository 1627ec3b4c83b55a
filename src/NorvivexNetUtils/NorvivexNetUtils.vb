' Wraps Win32 calls from netapi32, kernel32, oleaut32 and mpr so callers can add, delete and list
' users and global groups on a server, find a domain controller, list servers that advertise
' themselves on the network, and open a connection to a server. Most methods turn their string
' arguments into NUL-terminated UTF-16 byte arrays and pass element 0 by reference, so the API
' receives the address of a wide string. The enumeration methods receive a buffer address from the
' API and read name pointers out of it through aliases of lstrcpynW, lstrcpyW and lstrlenW. They
' then return the buffer to NetApiBufferFree. Failures surface as returned status codes,
' Debug.Print lines or a message box rather than exceptions, and no state is kept between calls.
Namespace NorvivexNetUtils

''' <summary>
''' Has no instance fields, only constants, layouts and external declarations, so each method sets
''' up and releases its own buffers and calls are independent of one another.
''' </summary>
Public Class clsNorvivexNetUtils

#Region "nested type and const declarations"
Private Const NO_ERROR = 0
Private Const ERROR_CANCELLED = 1223

    Private Const RESOURCETYPE_ANY As Integer = &H0

    ''' <summary>
    ''' ConnectToServer combines these two flags, which lets the system show a credentials prompt
    ''' owned by the window handle it is given.
    ''' </summary>
    Private Const CONNECT_INTERACTIVE As Integer = &H8
    Private Const CONNECT_PROMPT As Integer = &H10


    ' return values of NetServerEnum
    Private Const ERROR_SUCCESS = 0
    Private Const ERROR_MORE_DATA = 234
    ''' <summary>
    ''' Byte size of one SERVERINFO_101 record: six 4-byte Integer fields, 6 × 4 = 24. The server
    ''' enumerations step through the API buffer by this amount.
    ''' </summary>
    Private Const SIZE_SI_101 = 24

    ' dwServerType for NetServerEnum
    Private Const SV_TYPE_WORKSTATION = &H1
    ''' <summary>
    ''' EnumNetServer filters on this bit.
    ''' </summary>
    Private Const SV_TYPE_SERVER = &H2
    ''' <summary>
    ''' EnumSQLServers filters on this bit.
    ''' </summary>
    Private Const SV_TYPE_SQLSERVER = &H4
    Private Const SV_TYPE_DOMAIN_CTRL = &H8
    Private Const SV_TYPE_DOMAIN_BAKCTRL = &H10
    Private Const SV_TYPE_TIME_SOURCE = &H20
    Private Const SV_TYPE_AFP = &H40
    Private Const SV_TYPE_NOVELL = &H80
    Private Const SV_TYPE_DOMAIN_MEMBER = &H100
    Private Const SV_TYPE_PRINTQ_SERVER = &H200
    Private Const SV_TYPE_DIALIN_SERVER = &H400
    Private Const SV_TYPE_XENIX_SERVER = &H800
    Private Const SV_TYPE_SERVER_UNIX = SV_TYPE_XENIX_SERVER
    Private Const SV_TYPE_NT = &H1000
    Private Const SV_TYPE_WFW = &H2000
    Private Const SV_TYPE_SERVER_MFPN = &H4000
    Private Const SV_TYPE_SERVER_NT = &H8000
    Private Const SV_TYPE_POTENTIAL_BROWSER = &H10000
    Private Const SV_TYPE_BACKUP_BROWSER = &H20000
    Private Const SV_TYPE_MASTER_BROWSER = &H40000
    Private Const SV_TYPE_DOMAIN_MASTER = &H80000
    Private Const SV_TYPE_SERVER_OSF = &H100000
    Private Const SV_TYPE_SERVER_VMS = &H200000
    Private Const SV_TYPE_WINDOWS = &H400000
    Private Const SV_TYPE_DFS = &H800000
    Private Const SV_TYPE_CLUSTER_NT = &H1000000
    Private Const SV_TYPE_TERMINALSERVER = &H2000000
    Private Const SV_TYPE_CLUSTER_VS_NT = &H4000000
    Private Const SV_TYPE_DCE = &H10000000
    Private Const SV_TYPE_ALTERNATE_XPORT = &H20000000
    Private Const SV_TYPE_LOCAL_LIST_ONLY = &H40000000
    Private Const SV_TYPE_DOMAIN_ENUM = &H80000000
    ''' <summary>
    ''' As a VB hex literal this is the Integer -1, with every bit set.
    ''' </summary>
    Private Const SV_TYPE_ALL = &HFFFFFFFF

    ' User Priv Info
    Private Const USER_PRIV_MASK = &H3
    Private Const USER_PRIV_GUEST = &H0
    Private Const USER_PRIV_USER = &H1
    ''' <summary>
    ''' AddUser gives new accounts USER_PRIV_USER.
    ''' </summary>
    Private Const USER_PRIV_ADMIN = &H2

    ' User Flags Info
    Private Const UF_SCRIPT = &H1
    Private Const UF_ACCOUNTDISABLE = &H2
    Private Const UF_HOMEDIR_REQUIRED = &H8
    Private Const UF_LOCKOUT = &H10
    Private Const UF_PASSWD_NOTREQD = &H20
    Private Const UF_PASSWD_CANT_CHANGE = &H40
    ''' <summary>
    ''' AddUser sets UF_NORMAL_ACCOUNT Or UF_SCRIPT, which is &amp;H201.
    ''' </summary>
    Private Const UF_NORMAL_ACCOUNT = &H200

    ' NetUserEnum Parmeters
    Private Const FILTER_NORMAL_ACCOUNT = &H2


    ''' <summary>
    ''' Matches the NETRESOURCE field order, with the four string fields held as Int32 addresses.
    ''' The layout therefore assumes 4-byte pointers, and the caller must fill these fields with raw
    ''' addresses, as ConnectToServer does with a BSTR.
    ''' </summary>
    Private Structure NETRESOURCE
    Dim dwScope As UInteger
    Dim dwType As UInteger
    Dim dwDisplayType As UInteger
    Dim dwUsage As UInteger
    Dim lpLocalName As Int32
    Dim lpRemoteName As Int32
    Dim lpComment As Int32
    Dim lpProvider As Int32
End Structure


''' <summary>
''' The buffer argument receives the address of an array allocated by the API, which must be handed
''' back to NetApiBufferFree after it is read.
''' </summary>
Private Declare Function NetServerEnum Lib "netapi32.dll" (ByVal servername As String, ByVal level As Int32, ByRef buffer As Int32, ByVal prefmaxlen As Int32, ByRef entriesread As Int32, ByRef totalentries As Int32, ByVal servertype As Int32, ByVal domain As String, ByVal resumehandle As Int32) As Int32
Private Declare Function NetApiBufferFree Lib "netapi32.dll" (ByVal BufPtr As Int32) As Int32
''' <summary>
''' Copies cbCopy raw bytes from an unmanaged address into a SERVERINFO_101. The server enumerations
''' use it to read one record at a time.
''' </summary>
Private Declare Sub RtlMoveMemory Lib "KERNEL32" (ByRef hpvDest As SERVERINFO_101, ByVal hpvSource As Int32, ByVal cbCopy As Int32)
''' <summary>
''' This overload copies a hand-built TVariant into an Object, and PointerToString relies on it.
''' </summary>
Private Declare Sub RtlMoveMemory Lib "KERNEL32" (ByRef hpvDest As Object, ByRef hpvSource As TVariant, ByVal cbCopy As Int32)
Private Declare Function lstrcpyW Lib "KERNEL32" (ByVal lpszDest As String, ByVal lpszSrc As Int32) As Int32
''' <summary>
''' Allocates a new BSTR that copies the wide string at the given address.
''' </summary>
Private Declare Function SysAllocString Lib "OLEAUT32" (ByVal lpszSrc As Int32) As Int32
Private Declare Function VariantClear Lib "OLEAUT32" (ByRef var As TVariant) As Int32
''' <summary>
''' Receives the two 16-bit halves of a pointer, read separately by PtrToInt and then joined into
''' MungeLong.X.
''' </summary>
Public Structure MungeInt
    Public XLo As Integer
    Public XHi As Integer
    Public Dummy As Integer
End Structure

Public Structure MungeLong
    Public X As Long
    Public Dummy As Integer
End Structure


''' <summary>
''' Image of one NetServerEnum level-101 record when addresses are 4 bytes wide. The code reads only
''' lpszServerName from it.
''' </summary>
Private Structure SERVERINFO_101
  Dim dwPlatformId As Integer
  Dim lpszServerName As Integer
  Dim dwVersionMajor As Integer
  Dim dwVersionMinor As Integer
  Dim dwType As Integer
  Dim lpszComment As Integer
End Structure

Private Structure SERVER_INFO_101
  Dim dwPlatformId As Long
  Dim lpszServerName As Long
  Dim dwVersionMajor As Long
  Dim dwVersionMinor As Long
  Dim dwType As Long
  Dim lpszComment As Long
End Structure

''' <summary>
''' 16-byte image of an OLE VARIANT: the vt type tag, three reserved words, then the BSTR address in
''' the data slot. PointerToString copies exactly these 16 bytes.
''' </summary>
Private Structure TVariant
  Dim vt As Short
  Dim wr1 As Short
  Dim wr2 As Short
  Dim wr3 As Short
  Dim bstr As Integer
  Dim temp As Integer
End Structure
#End Region

Public Structure TUser0
     Dim ptrName As Long
 End Structure
 
 ''' <summary>
 ''' Field order follows USER_INFO_1, so NetUserAdd1 can read it at level 1. The string fields are
 ''' addresses of API-allocated buffers, and zero means none.
 ''' </summary>
 Public Structure TUser1
     Dim ptrName As Integer
     Dim ptrPassword As Integer
     Dim dwPasswordAge As Integer
     Dim dwPriv As Integer
     Dim ptrHomeDir As Integer
     Dim ptrComment As Integer
     Dim dwFlags As Integer
     Dim ptrScriptPath As Integer
 End Structure
 
 ''' <summary>
 ''' Each name parameter in these Net declarations is ByRef Byte, so passing element 0 of a UTF-16
 ''' byte array hands the API the array's address.
 ''' </summary>
 Public Declare Function NetGetDCName Lib "NETAPI32.DLL" (ByRef ServerName As Byte, _
                                                         ByRef DomainName As Byte, _
                                                         ByRef DCNPtr As Integer) As Integer
 
 Public Declare Function NetUserDel Lib "NETAPI32.DLL" (ByRef ServerName As Byte, _
                                                       ByRef UserName As Byte) As Integer
 
 Public Declare Function NetGroupAddUser Lib "NETAPI32.DLL" (ByRef ServerName As Byte, _
                                                           ByRef GroupName As Byte, _
                                                           ByRef UserName As Byte) As Integer
 
 Public Declare Function NetGroupDelUser Lib "NETAPI32.DLL" (ByRef ServerName As Byte, _
                                                           ByRef GroupName As Byte, _
                                                           ByRef UserName As Byte) As Integer
 
 Public Declare Function NetUserAdd1 Lib "NETAPI32.DLL" Alias "NetUserAdd" _
                                      (ByRef ServerName As Byte, _
                                       ByVal Level As Integer, _
                                       ByRef Buffer As TUser1, _
                                       ByRef ParmError As Integer) As Integer
 
  
 Public Declare Function NetUserEnum0 Lib "NETAPI32.DLL" Alias "NetUserEnum" _
                                     (ByRef ServerName As Byte, _
                                      ByVal Level As Integer, _
                                      ByVal lFilter As Integer, _
                                      ByRef Buffer As Integer, _
                                      ByVal PrefMaxLen As Integer, _
                                      ByRef EntriesRead As Integer, _
                                      ByRef TotalEntries As Integer, _
                                      ByRef ResumeHandle As Integer) As Integer

 Public Declare Function NetGroupGetUsers0 Lib "NETAPI32.DLL" Alias "NetGroupGetUsers" _
                                        (ByRef ServerName As Byte, _
                                         ByRef GroupName As Byte, _
                                         ByVal Level As Integer, _
                                         ByRef Buffer As Integer, _
                                         ByVal PrefMaxLen As Integer, _
                                         ByRef EntriesRead As Integer, _
                                         ByRef TotalEntries As Integer, _
                                         ByRef ResumeHandle As Integer) As Integer
 
 
 Public Declare Function NetGroupEnum0 Lib "NETAPI32.DLL" Alias "NetGroupEnum" _
                                       (ByRef ServerName As Byte, _
                                        ByVal Level As Integer, _
                                        ByRef Buffer As Integer, _
                                        ByVal PrefMaxLen As Integer, _
                                        ByRef EntriesRead As Integer, _
                                        ByRef TotalEntries As Integer, _
                                        ByRef ResumeHandle As Integer) As Integer
 
 Public Declare Function NetUserGetGroups0 Lib "NETAPI32.DLL" Alias "NetUserGetGroups" _
                                      (ByRef ServerName As Byte, _
                                       ByRef UserName As Byte, _
                                       ByVal Level As Integer, _
                                       ByRef Buffer As Integer, _
                                       ByVal PrefMaxLen As Integer, _
                                       ByRef EntriesRead As Integer, _
                                       ByRef TotalEntries As Integer) As Integer
 
 Public Declare Function NetApiBufferFree Lib "NETAPI32.DLL" _
  (ByVal Ptr As Long) As Long
 
 Public Declare Function NetAPIBufferAllocate Lib "NETAPI32.DLL" Alias "NetApiBufferAllocate" _
  (ByVal ByteCount As Integer, ByRef Ptr As Integer) As Integer
 
 ''' <summary>
 ''' Copies the wide string at Ptr into the byte array that starts at RetVal. The array must hold
 ''' the whole string plus its NUL; the enumeration buffers are 100 bytes, which fits 49 characters
 ''' and the terminator.
 ''' </summary>
 Public Declare Function PtrToStr Lib "Kernel32" Alias "lstrcpyW" _
  (ByRef RetVal As Byte, ByVal Ptr As Integer) As Integer
 
 ''' <summary>
 ''' The reverse copy: it writes the UTF-16 bytes, terminator included, into unmanaged memory at
 ''' Ptr.
 ''' </summary>
 Public Declare Function StrToPtr Lib "Kernel32" Alias "lstrcpyW" _
  (ByVal Ptr As Integer, ByRef Source As Byte) As Integer
 
 ''' <summary>
 ''' Called with nCharCount 2, lstrcpynW copies at most one wide character and then a NUL. That
 ''' places 16 bits from Ptr in the low half of RetVal and zero in the high half, and a zero
 ''' character also yields zero.
 ''' </summary>
 Public Declare Function PtrToInt Lib "Kernel32" Alias "lstrcpynW" _
  (ByRef RetVal As Integer, ByVal Ptr As Integer, ByVal nCharCount As Integer) As Integer
 
 ''' <summary>
 ''' Returns a length in characters, not bytes.
 ''' </summary>
 Public Declare Function StrLen Lib "Kernel32" Alias "lstrlenW" _
  (ByVal Ptr As Integer) As Integer
 
 ''' <summary>
 ''' Returns the NetGroupAddUser status unchanged; only the 2220 case also writes a note.
 ''' </summary>
 Public Function AddUserToGroup(ByVal SName As String, ByVal GName As String, ByVal UName As String) As Long
     Dim Servername As Byte()
     Dim Groupname As Byte()
     Dim Username As Byte()
     Dim Rs As Long
     
     ' A trailing NUL ends each name for the API, which reads them as UTF-16.
     Servername = System.Text.Encoding.Unicode.GetBytes(SName & vbNullChar)
     Groupname = System.Text.Encoding.Unicode.GetBytes(GName & vbNullChar)
     Username = System.Text.Encoding.Unicode.GetBytes(UName & vbNullChar)
     
     Rs = NetGroupAddUser(Servername(0), Groupname(0), Username(0))
     If Rs = 2220 Then   'no such user group
         Debug.Print("There is no **GLOBAL** group '" & GName & "'")
     End If
     AddUserToGroup = Rs
 End Function


 ''' <summary>
 ''' Deletes UName on server SName and returns the API status as is, with no logging.
 ''' </summary>
 Public Function DelUser(ByVal SName As String, ByVal UName As String) As Long
     Dim Servername As Byte()
     Dim Username As Byte()
     
     Username = System.Text.Encoding.Unicode.GetBytes(UName & vbNullChar)
     Servername = System.Text.Encoding.Unicode.GetBytes(SName & vbNullChar)
     
     
     DelUser = NetUserDel(Servername(0), Username(0))
     
 End Function
 

 ''' <summary>
 ''' Mirrors AddUserToGroup, but removes the membership instead of adding it.
 ''' </summary>
 Public Function DelUserFromGroup(ByVal SName As String, ByVal GName As String, ByVal UName As String) As Long
     Dim Servername As Byte()
     Dim Groupname As Byte()
     Dim Username As Byte()
     Dim Rs As Long
     
     Servername = System.Text.Encoding.Unicode.GetBytes(SName & vbNullChar)
     Groupname = System.Text.Encoding.Unicode.GetBytes(GName & vbNullChar)
     Username = System.Text.Encoding.Unicode.GetBytes(UName & vbNullChar)
     
     Rs = NetGroupDelUser(Servername(0), Groupname(0), Username(0))
     If Rs = 2220 Then   'no such user group
         Debug.Print("There is no **GLOBAL** group '" & GName & "'")
     End If
     DelUserFromGroup = Rs
 End Function
 
''' <summary>
''' With an empty UName it prints every global group on SName; otherwise it prints the groups UName
''' belongs to, one Debug line per group. It returns the last status from the enumeration call, so a
''' mid-loop failure returns that error code.
''' </summary>
Public Function EnumerateGroups(ByVal SName As String, ByVal UName As String) As Long
 Dim Servername As Byte()
 Dim Username As Byte()
 Dim ptrBuf As Integer
 Dim sBuf(99) As Byte
 Dim sGroup As String
 Dim Munge As MungeLong
 Dim Scratch As MungeInt
 Dim pref As Integer
 Dim read As Integer
 Dim total As Integer
 Dim rs As Long
 Dim ii As Integer
 Dim [Resume] As Integer
 
 Servername = System.Text.Encoding.Unicode.GetBytes(SName & vbNullChar)
 'The username is blank if this function is called to enumerate the server's groups, it is the name of a user if we are extracting user groups
 Username = System.Text.Encoding.Unicode.GetBytes(UName & vbNullChar)
 ' Preferred maximum buffer size in bytes. A small value makes NetGroupEnum return
 ' ERROR_MORE_DATA, and Resume then carries the position into the next pass.
 pref = 255
 [Resume] = 0
 
 Do
     If UName = "" Then
         rs = NetGroupEnum0(Servername(0), 0, ptrBuf, pref, read, total, [Resume])
     Else
         ' NetUserGetGroups has no resume handle, so it is asked for the whole list at once (-1).
         rs = NetUserGetGroups0(Servername(0), Username(0), 0, ptrBuf, -1, read, total)
     End If
     
     ' Assigned before the error check so that an early Exit Function still returns the failing
     ' status.
     EnumerateGroups = rs
 
     If rs <> ERROR_SUCCESS And rs <> ERROR_MORE_DATA Then
         Debug.Print("Error " & rs & " enumerating group " & read & " of " & total)
         Exit Function
     End If
     
     ' Each level-0 entry is a single 4-byte name pointer, so entry ii starts at ptrBuf + (ii - 1)
     ' * 4; for example, the third entry is at ptrBuf + 8.
     For ii = 1 To read
         rs = PtrToInt(Scratch.XLo, ptrBuf + ((ii - 1) * 4), 2)
         rs = PtrToInt(Scratch.XHi, ptrBuf + ((ii - 1) * 4) + 2, 2)
         ' Joins the halves into one address: XHi = &H1234 and XLo = &H5678 give &H12345678.
         Munge.X = (Scratch.XHi << 16) Or Scratch.XLo
         rs = PtrToStr(sBuf(0), Munge.X)
         
         ' Left trims the decoded 50-character buffer to the StrLen character count. This drops
         ' the terminator and any characters left over from a longer earlier name.
         sGroup = Left(System.Text.Encoding.Unicode.GetString(sBuf), StrLen(Munge.X))
         Debug.Print("Group: " & sGroup)
     Next
     ' Freed on every pass, before the next call replaces ptrBuf with a new buffer.
     rs = NetApiBufferFree(ptrBuf)
 Loop While read <> total
 


End Function


''' <summary>
''' Collects the names of normal accounts on SName, or the members of global group GName, into an
''' ArrayList. "(LOCAL)" in any letter case stands for this computer. On an API error it returns the
''' names gathered up to that point.
''' </summary>
Public Function EnumerateUsers(ByVal SName As String, ByVal GName As String) As System.Collections.ArrayList
    Dim Servername As Byte()
    Dim Groupname As Byte()
    Dim ptrBuf As Integer
    Dim sBuf(99) As Byte
    Dim sUser As String
    Dim Munge As MungeLong
    Dim Scratch As MungeInt
    Dim pref As Integer
    Dim read As Integer
    Dim total As Integer
    Dim rs As Integer
    Dim ii As Short
    Dim [Resume] As Integer
    Dim Temp As System.Collections.ArrayList

    
    If UCase(SName) = "(LOCAL)" Then SName = My.Computer.Name
    ' Names are encoded as UTF-16, the form the wide-character API reads.
    Servername = System.Text.Encoding.Unicode.GetBytes(SName & vbNullChar)

    
    Groupname = System.Text.Encoding.Unicode.GetBytes(GName & vbNullChar)
    pref = 255
    [Resume] = 0
    
    Temp = New System.Collections.ArrayList

    Do
        If GName = "" Then
            'always in the domain I always use a domain
            rs = NetUserEnum0(Servername(0), 0, FILTER_NORMAL_ACCOUNT, ptrBuf, pref, read, total, [Resume])
        Else
            ' Resume lets the member list continue across passes when pref is too small for the
            ' whole list.
            rs = NetGroupGetUsers0(Servername(0), Groupname(0), 0, ptrBuf, pref, read, total, [Resume])
        End If
        
        ' Set before the error check so an early exit returns the partial list rather than
        ' Nothing.
        EnumerateUsers = Temp
    
        If rs <> ERROR_SUCCESS And rs <> ERROR_MORE_DATA Then
            Debug.Print("Error " & rs & " enumerating user " & read & " of " & total)
            If rs = 2220 Then   'no such user group
                Debug.Print("There is no **GLOBAL** group '" & GName & "'")
            End If
            Exit Function
        End If
        
        ' Uses the same pointer-reassembly steps as EnumerateGroups: 4 bytes per entry, two 16-bit
        ' reads, then a copy of the string.
        For ii = 1 To read
            rs = PtrToInt(Scratch.XLo, ptrBuf + ((ii - 1) * 4), 2)
            rs = PtrToInt(Scratch.XHi, ptrBuf + ((ii - 1) * 4) + 2, 2)
            Munge.X = (Scratch.XHi << 16) Or Scratch.XLo
            rs = PtrToStr(sBuf(0), Munge.X)
            
            sUser = Left(System.Text.Encoding.Unicode.GetString(sBuf), StrLen(Munge.X))
            Temp.Add(sUser)
        Next
        ' Releases this pass's buffer before the loop asks the API for the next one.
        rs = NetApiBufferFree(ptrBuf)

    Loop While read <> total
    
    EnumerateUsers = Temp


End Function
 
 ''' <summary>
 ''' Returns the domain controller name that NetGetDCName reports, or "" when the call fails; the
 ''' failure code is only printed.
 ''' </summary>
 Public Function GetPrimaryDCName(ByVal MName As String, ByVal DName As String) As String
     '#######################################################################
     '# Use: Get Primary Domain Controller Name
     '# In : Machine, Domain Name
     '#######################################################################
     Dim RV As Long
     Dim Buffer As Integer
     Dim Machine As Byte()
     Dim Domain As Byte()
     ' Fixed buffer that PtrToStr fills from the API's string before that string is freed.
     Dim DCName(0 To 100) As Byte
     
     Machine = System.Text.Encoding.Unicode.GetBytes(MName & vbNullChar)
     Domain = System.Text.Encoding.Unicode.GetBytes(DName & vbNullChar)
     
     RV = NetGetDCName(Machine(0), Domain(0), Buffer)
     
     If RV <> ERROR_SUCCESS Then
        Debug.Print("Error: " & RV)
        Return ""
     End If
 
     RV = PtrToStr(DCName(0), Buffer)
     ' The API buffer can be released here because the name has already been copied into DCName.
     RV = NetApiBufferFree(Buffer)
     
     ' The unused tail of DCName is zero bytes, so splitting on NUL keeps only the name.
     GetPrimaryDCName = Split(System.Text.Encoding.Unicode.GetString(DCName), vbNullChar)(0)
 
 End Function
 
 ''' <summary>
 ''' Creates a normal account with a password on SName. TUser1 carries addresses rather than
 ''' strings, so the name and password are first copied into buffers from NetApiBufferAllocate. Both
 ''' buffers are freed after the call whatever its outcome, and the NetUserAdd status is returned.
 ''' </summary>
 Public Function AddUser(ByVal SName As String, ByVal UName As String, ByVal PWD As String) As Long
     Dim Servername As Byte()
     Dim Username As Byte()
     Dim Password As Byte()
     Dim Uif As TUser1
     Dim plErr As Integer
     Dim ptrName As Integer
     Dim ptrPWD As Integer
     Dim rs As Long
     
     Servername = System.Text.Encoding.Unicode.GetBytes(SName & vbNullChar)
     Username = System.Text.Encoding.Unicode.GetBytes(UName & vbNullChar)
     Password = System.Text.Encoding.Unicode.GetBytes(PWD & vbNullChar)
     
     ' Each size is UBound + 1, the byte count including the terminator; for example, "bob" gives
     ' 8 bytes.
     rs = NetAPIBufferAllocate(UBound(Username) + 1, ptrName)
     rs = NetAPIBufferAllocate(UBound(Password) + 1, ptrPWD)
     
     ' Fills each allocated buffer with its UTF-16 text and terminator, so the addresses stored in
     ' Uif point to valid strings.
     rs = StrToPtr(ptrName, Username(0))
     rs = StrToPtr(ptrPWD, Password(0))
     
     With Uif
         .ptrName = ptrName
         .ptrPassword = ptrPWD
         ' # the following settings are critical
         ' # -------------------------------------
         .dwPasswordAge = 3
         .dwPriv = USER_PRIV_USER
         .ptrHomeDir = 0
         .ptrComment = 0
         .dwFlags = UF_NORMAL_ACCOUNT Or UF_SCRIPT
         .ptrScriptPath = 0
     End With
     
     ' Level 1 tells the API to read Uif as USER_INFO_1. When a parameter is rejected, plErr
     ' receives the index of the offending field.
     rs = NetUserAdd1(Servername(0), 1, Uif, plErr)
     AddUser = rs
     
     If rs <> ERROR_SUCCESS Then
         Debug.Print("Error " & rs & " in parameter " & plErr & " when adding user " & UName)
     End If
     
     
     ' Safe to free only here, after NetUserAdd has consumed the strings at these addresses.
     rs = NetApiBufferFree(ptrName)
     rs = NetApiBufferFree(ptrPWD)
     
 End Function
 
 
#Region "table wise old code"


    ''' <summary>
    ''' Turns the address of a NUL-terminated wide string into a .NET String. It places a fresh BSTR
    ''' copy in a hand-built VARIANT, then copies that VARIANT into an Object, which the runtime
    ''' reads as a String.
    ''' </summary>
    Private Function PointerToString(ByVal lpszString As Integer) As String
        Dim Value As TVariant
        Dim Temp As Object

        ' VariantType.String has the value of VT_BSTR, so the copied VARIANT is read as a string.
        Value.vt = VariantType.String
        Value.bstr = SysAllocString(lpszString)
        Temp = VariantType.Null
        ' 16 is the size of TVariant: four Shorts (8 bytes) plus two Integers (8 bytes).
        RtlMoveMemory(Temp, Value, 16)
        ' Filling Temp hands the BSTR to the marshaler, which frees it after the copy, so Value is
        ' emptied and VariantClear does not free it a second time.
        Value.vt = VariantType.Empty
        VariantClear(Value)
        PointerToString = CStr(Temp)
    End Function

    ''' <summary>
    ''' Lists the names of machines that advertise SV_TYPE_SQLSERVER. The Nothing server name and
    ''' domain mean the local computer and its primary domain. A dwPrefMaxLen of -1 asks for all
    ''' entries in one buffer, and the loop ends once the entries read reach the total.
    ''' </summary>
    Private Function EnumSQLServers() As System.Collections.ArrayList
        Dim si As SERVERINFO_101
        Dim bufPointer As Integer
        Dim Temp As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim i, siPointer As Integer
        Dim netRet As Integer
        Dim dwEntriesRead As Integer
        Dim dwLevel As Integer
        Dim dwPrefMaxLen As Integer
        Dim dwServerType As Integer
        Dim dwTotalEntries As Integer
        Dim lpszServerName As String = Nothing
        Dim lpszDomain As String = Nothing
        Dim hResume As Long

        dwLevel = 101       'information level
        bufPointer = 0
        dwPrefMaxLen = -1
        dwEntriesRead = 0
        dwTotalEntries = 0
        dwServerType = SV_TYPE_SQLSERVER
        hResume = 0

        Do
            netRet = NetServerEnum(lpszServerName, _
                                   dwLevel, _
                                   bufPointer, _
                                   dwPrefMaxLen, _
                                   dwEntriesRead, _
                                   dwTotalEntries, _
                                   dwServerType, _
                                   lpszDomain, _
                                   hResume)

            If (netRet = ERROR_SUCCESS Or netRet = ERROR_MORE_DATA) And dwEntriesRead > 0 Then
                siPointer = bufPointer
                For i = 1 To dwEntriesRead
                    ' roll the pointer along
                    RtlMoveMemory(si, siPointer, SIZE_SI_101)
                    Temp.Add(PointerToString(si.lpszServerName))
                    ' Advances one record: entry 2 is at bufPointer + 24 and entry 3 at + 48.
                    siPointer = siPointer + SIZE_SI_101
                Next
            Else
                ' Also shown when the call succeeds with zero entries, because the branch requires
                ' dwEntriesRead > 0.
                MsgBox("NetServerEnum failed: " & netRet)
            End If

            ' Runs on success and failure alike, so each pass releases whatever buffer the API
            ' returned.
            NetApiBufferFree(bufPointer)


        Loop Until dwEntriesRead >= dwTotalEntries

        EnumSQLServers = Temp

    End Function


''' <summary>
''' Builds a HostServer for each machine with SV_TYPE_SERVER, then keeps only those whose names
''' appear in EnumSQLServers' list, with HaveSQLServer set. Servers without a match are dropped from
''' the result.
''' </summary>
Public Function EnumNetServer() As System.Collections.ArrayList
        Dim si As SERVERINFO_101
        Dim bufPointer As Integer
        Dim Temp As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim i, j As Integer
        Dim netRet As Integer
        Dim dwEntriesRead As Integer
        Dim dwLevel As Integer
        Dim dwPrefMaxLen As Integer
        Dim dwServerType As Integer
        Dim dwTotalEntries As Integer
        Dim lpszServerName As String = Nothing
        Dim lpszDomain As String = Nothing
        Dim hResume As Long


        Dim Server1 As HostServer
        Dim Final As New System.Collections.ArrayList
        Dim SqlList As System.Collections.ArrayList
        Dim siPointer As Integer

        dwLevel = 101       'information level
        bufPointer = 0
        dwPrefMaxLen = -1
        dwEntriesRead = 0
        dwTotalEntries = 0
        dwServerType = SV_TYPE_SERVER
        hResume = 0

        Do
            netRet = NetServerEnum(lpszServerName, _
                                   dwLevel, _
                                   bufPointer, _
                                   dwPrefMaxLen, _
                                   dwEntriesRead, _
                                   dwTotalEntries, _
                                   dwServerType, _
                                   lpszDomain, _
                                   hResume)

            If (netRet = ERROR_SUCCESS Or netRet = ERROR_MORE_DATA) And dwEntriesRead > 0 Then
                siPointer = bufPointer
                For i = 1 To dwEntriesRead
                    ' roll the pointer along
                    RtlMoveMemory(si, siPointer, SIZE_SI_101)
                    Server1 = New HostServer
                    Server1.Name = PointerToString(si.lpszServerName)
                    Server1.HaveSQLServer = False
                    Server1.HaveTVSServer = False
                    Temp.Add(Server1)
                    siPointer = siPointer + SIZE_SI_101
                Next
            Else
                MsgBox("NetServerEnum failed: " & netRet)
            End If

            NetApiBufferFree(bufPointer)


        Loop Until dwEntriesRead >= dwTotalEntries

        ' A second network enumeration, run after the server list is complete.
        SqlList = EnumSQLServers()

        If Not SqlList Is Nothing Then
            For i = 0 To Temp.Count - 1
                Server1 = Temp.Item(i)
                For j = 0 To SqlList.Count - 1
                    ' Names are compared exactly. If a name appears twice in SqlList, the same
                    ' HostServer object is added to Final twice.
                    If SqlList.Item(j) = Server1.Name Then
                        Server1.HaveSQLServer = True
                        Final.Add(Server1)
                    End If
                Next
            Next
        End If


        ' Returns only the filtered list; Temp, which holds every server found, is discarded.
        EnumNetServer = Final

    End Function

#End Region


#Region "Connect To Server"

    Private Declare Unicode Function WNetCancelConnection Lib "MPR" Alias "WNetCancelConnectionW" (ByVal lpName As String, ByVal fForce As Integer) As UInteger
    Private Declare Auto Function WNetUseConnection Lib "MPR" Alias "WNetUseConnectionW" (ByVal hWndOwner As Integer, ByRef lpNetResource As NETRESOURCE, ByVal lpUsername As Integer, ByVal lpPassword As Integer, ByVal dwFlags As UInteger, ByVal lpAccessName As Integer, ByRef lpBufferSize As UInteger, ByRef lpResult As UInteger) As UInteger
    Private Declare Unicode Function SysAllocString Lib "OLEAUT32" (ByVal sz As String) As Integer
    Private Declare Auto Sub SysFreeString Lib "OLEAUT32" (ByVal bstr As Integer)


    ''' <summary>
    ''' Drops any existing connection to lpServerName and then asks WNet to connect to it, prompting
    ''' for credentials if needed. It returns the WNetUseConnection result code.
    ''' </summary>
    Public Function ConnectToServer(ByVal hwndOwner As Integer, ByVal lpServerName As String) As UInteger
        Dim lpBufferSize As UInteger
        Dim lpResult As UInteger
        Dim lResult As UInteger
        Dim nr As NETRESOURCE

        nr.dwType = RESOURCETYPE_ANY
        nr.lpLocalName = 0
        ' The BSTR gives lpRemoteName a fixed unmanaged wide-string address that stays valid
        ' through the call. It is freed after the call.
        nr.lpRemoteName = SysAllocString(lpServerName)
        nr.lpProvider = 0
        lpBufferSize = 0

        ' fForce 1 cancels even when files are open. The result is ignored, so having no existing
        ' connection does not stop the connect.
        WNetCancelConnection(lpServerName, 1)

        ' Zero user name and password addresses mean default credentials. A zero lpAccessName with
        ' size 0 asks for no returned access name.
        lResult = WNetUseConnection(hwndOwner, _
                                    nr, _
                                    0, _
                                    0, _
                                    (CONNECT_INTERACTIVE Or CONNECT_PROMPT), _
                                    0, _
                                    lpBufferSize, _
                                    lpResult)

        ' Frees the BSTR allocated for lpRemoteName now that WNetUseConnection has returned.
        SysFreeString(nr.lpRemoteName)


        Return lResult

    End Function

#End Region


End Class


End Namespace

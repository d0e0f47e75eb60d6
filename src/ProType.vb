''' <summary>
''' Keeps program-wide state in public module fields, so any code in the program reads and writes it
''' without passing it around. Several values exist both as a String and as a Date with a US suffix,
''' and some names recur with a trailing underscore. Nothing here ties these copies together, so
''' each copy must be updated on its own.
''' </summary>
Public Module ProType
    ''' <summary>
    ''' Declared with upper bound 300, so the array has 301 elements, indexes 0 to 300.
    ''' </summary>
    Public Spieg(300) As String
    Public MyRecord As Record

    Public Cliente As String
    Public CodeCliente As String
    Public LCliente As String
    Public User As String
    Public LUser As String
    Public MaxAvv As String
    Public DataRif As String
    Public DataRifUS As Date
    Public DataFix As String
    Public DataFixUS As Date

    Public Avv As String
    Public DataCli As String
    Public DataCliUS As Date
    Public DataMax As String
    Public DataMaxUS As Date
    Public MaxAvvPrec As String
    Public TipoPrg As String
    Public DeltaGG As String
    Public Pass As String
    Public Password As String
    Public DataMinInst As String
    Public DataMinInstUS As Date
    Public DataMaxInst As String
    Public DataMaxInstUS As Date
    Public CurrentData As String
    Public CurrentDataUS As Date
    Public DataOraCartellaBin As String

    Public CodCli As String
    ''' <summary>
    ''' The VBFixedString widths total 115 characters. The attribute fixes these lengths only when
    ''' the record goes through the Visual Basic file functions such as FilePut and FileGet, so
    ''' changing any width changes the record length those functions use.
    ''' </summary>
    Public Structure Record
        <VBFixedString(8)> Public Cliente As String
        <VBFixedString(8)> Public User As String
        <VBFixedString(4)> Public Avviamenti As String
        <VBFixedString(16)> Public DataRif As String
        <VBFixedString(4)> Public Accessi As String
        <VBFixedString(8)> Public DataCliente As String
        <VBFixedString(10)> Public DataMax As String
        <VBFixedString(3)> Public TipoPrg As String
        <VBFixedString(4)> Public DeltaGG As String
        <VBFixedString(10)> Public DMinIns As String
        <VBFixedString(10)> Public DMaxIns As String
        <VBFixedString(10)> Public Current As String
        <VBFixedString(5)> Public PasswordBatt As String
        <VBFixedString(3)> Public Codcli As String
        <VBFixedString(12)> Public Filler As String
    End Structure
    Public ErrProt As Boolean
    Public ErrProtDesc As String
    Public ErrProtCode As String

    Public MaxAvv_ As String
    Public DataRif_ As String
    Public Avv_ As String
    Public DataMax_ As String
    Public DeltaGG_ As String
    Public CurrentData_ As String
    Public DataOraCartellaBin_ As String
End Module

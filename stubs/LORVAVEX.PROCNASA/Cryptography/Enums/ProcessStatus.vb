' Stand-in for the maker's Cryptography.Enums.ProcessStatus: outcome of FirebirdCryptography.ExtractAndEncryptPrivateKeyEx.
Namespace Cryptography.Enums
    Public Enum ProcessStatus
        Completed = 0
        PasswordIncorrect
        ProblemInGeneratingFile
        ProblemWhileReadingFile
        PublicAndPrivateKeyNotMatch
        ProblemInGeneratingConfigFile
        ProblemCreatingPemCertificateFile
        ProblemCreatingPfxFileWithCertificateAndPrivateKey
        ProblemReadingPfxFileWithCertificateAndPrivateKey
    End Enum
End Namespace

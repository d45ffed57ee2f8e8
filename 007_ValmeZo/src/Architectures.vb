' Target processor architectures, each tagged with a human-readable description.
Imports System.ComponentModel

Public Enum Architectures
    <Description("32 bits")> X86
    <Description("64 bits")> X64
    <Description("Itanium (Obsolete)")> IA64
    <Description("ARM (Mobile)")> ARM
End Enum

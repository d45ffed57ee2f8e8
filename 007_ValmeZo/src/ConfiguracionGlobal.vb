Partial Module ConfiguracionGlobal


End Module

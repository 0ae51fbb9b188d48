# Stand-in for SQL Server's sqlps module: its SqlServer provider (SQLSERVER:\SQL\<host>\<instance>)
# answered by a PostgreSQL server through Npgsql.
@{
    RootModule        = 'sqlps.dll'
    ModuleVersion     = '1.0'
    GUID              = '5b1f3c2e-8d4a-4f6b-9e0c-7a2d1b3c4e5f'
    Description       = 'SqlServer provider over a PostgreSQL server'
    CmdletsToExport   = @()
    FunctionsToExport = @()
    VariablesToExport = @()
    AliasesToExport   = @()
}

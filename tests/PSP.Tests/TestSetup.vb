' The program's windows share one WinForms message loop and one PowerShell engine: tests run one
' at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

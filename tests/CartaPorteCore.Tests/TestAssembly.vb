' The tests that reach the SQL Server stand-in point the framework's one shared configuration (GLOBAL.CONFIG) at a database of
' their own, so they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The lib keeps its connection and configuration in process-wide globals ([GLOBAL].CONFIG, gGeneralConfig), which
' each test points at its own database: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

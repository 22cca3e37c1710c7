' The host job logs in through process-wide globals (EVRERA.GLOBAL.CONFIG, gUsuario) and its screens, like the others
' here, are WinForms shown on the test's thread: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

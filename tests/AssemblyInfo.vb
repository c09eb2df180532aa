' The programs share the registry, the settings file and the probe's stand-in: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

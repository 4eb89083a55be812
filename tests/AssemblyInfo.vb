' The plug-in, the host stand-in and My.Settings hold process-wide state: run tests one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

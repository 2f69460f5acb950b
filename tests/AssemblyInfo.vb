' the programs keep their settings and database in shared globals, so the test classes run one at a time
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

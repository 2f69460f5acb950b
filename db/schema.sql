-- The tables and columns that the programs' given SQL and readers name (SQLite, for the Jet stand-in in stubs/).
-- Yes/No columns are BOOLEAN and dates DATETIME, so that they read back as Boolean and Date; DOUBLE reads back as Double.

-- TrayScout: TestWorker.vb (it writes the console's Log table, and reads Schedules and tblHoliday)
CREATE TABLE ContactMedia (TestID INTEGER, ContactID INTEGER, M1 BOOLEAN, Me BOOLEAN, HP BOOLEAN, WP BOOLEAN,
  CP BOOLEAN, P1 BOOLEAN, P2 BOOLEAN, P3 BOOLEAN);
CREATE TABLE TestNotification (TestID INTEGER, LogID INTEGER, ContactID INTEGER, ContactMedia INTEGER, Addressee TEXT,
  TestDT DATETIME, NotifyDT DATETIME, Status BOOLEAN, ErrorMessage TEXT);
-- TrayScout: App.vb (TrayMonitor), RegTools.vb
CREATE TABLE ajm_svcall (JOBID INTEGER PRIMARY KEY AUTOINCREMENT, JOBSTAT TEXT, CALLID INTEGER, TYPECD TEXT, VARCHAR TEXT,
  SNDCNT INTEGER, EVALDATE DATETIME, LASTRUN DATETIME, NEXTDATE DATETIME);
CREATE TABLE MonLog (UID INTEGER PRIMARY KEY, lastloaded BOOLEAN, action BOOLEAN, runjobs TEXT);

-- quadeTro: ScoutSettings.vb
CREATE TABLE registration (RefuseUpdate BOOLEAN, scoutRegContact TEXT, scoutRegEMail TEXT, scoutRegCompanyName TEXT,
  scoutRegAddr1 TEXT, scoutRegAddr2 TEXT, scoutRegCity TEXT, scoutRegSt TEXT, scoutRegZip TEXT, scoutRegCPUID TEXT,
  RegUpdate BOOLEAN, scoutRegSerial TEXT, scoutDBVersionID TEXT);
CREATE TABLE Config (scoutWebSite TEXT, scoutDefTimeOut INTEGER, scoutLogLength INTEGER, scoutMaxLogLength INTEGER,
  scoutDateDispUTC BOOLEAN, emServer TEXT, emAddr TEXT, emUseCDO BOOLEAN, emUseLogon BOOLEAN, emAccount TEXT,
  emPassword TEXT, emUseSPA BOOLEAN, emPort INTEGER, emSecure BOOLEAN, emTimeOut INTEGER, scoutTimeServer1 TEXT,
  scoutTimeServer2 TEXT, scoutTimeSyncFreq INTEGER, scoutTSProxy INTEGER, scoutFTPAnonPW TEXT);
-- quadeTro: Aj_1620.vb (main window)
CREATE TABLE Resource (ResID INTEGER PRIMARY KEY AUTOINCREMENT, Name TEXT);
CREATE TABLE Log (LogID INTEGER PRIMARY KEY AUTOINCREMENT, ResID INTEGER, dtAdded DATETIME, cType TEXT, CheckName TEXT,
  CheckResult TEXT, ElapsedTime DOUBLE, Data TEXT);
CREATE TABLE Status (StatusCode TEXT, EqLogCode TEXT, CreatedAt DATETIME, Active INTEGER);
-- Reports: Aj_1620.vb (rptDispName, rptPlaceOnMenu), aj_2438.vb (rID ... rFieldList), ScheduleBuilder.vb (rSchedID, rFlags)
CREATE TABLE Reports (rID INTEGER PRIMARY KEY AUTOINCREMENT, rName TEXT, rTitleText TEXT, rTemplate TEXT, rDesc TEXT,
  dHighDate INTEGER, rFilePath TEXT, cStaticPath BOOLEAN, cAutoLaunch BOOLEAN, rOneTime BOOLEAN, rServer TEXT,
  rOneACH BOOLEAN, cPathBox BOOLEAN, rDateRange TEXT, dStartDate DATETIME, dEndDate DATETIME, rFieldList TEXT,
  rptDispName TEXT, rptPlaceOnMenu BOOLEAN, rSchedID INTEGER, rFlags INTEGER);
CREATE TABLE Templates (rTitle TEXT, rFilePath TEXT, rTable TEXT, tServer BOOLEAN, tDates BOOLEAN, rTemplate TEXT);
-- Schedules: ScheduleBuilder.vb, Aj_2544.vb, TrayScout TestWorker.vb and RegTools.vb
CREATE TABLE Schedules (SchedulesPK INTEGER PRIMARY KEY AUTOINCREMENT, SchedName TEXT, Description TEXT,
  ReadOnly BOOLEAN, Holiday BOOLEAN, IdxMap TEXT);
-- quadeTro: Holiday.vb, Aj_48.vb
CREATE TABLE tblHoliday (ID INTEGER PRIMARY KEY AUTOINCREMENT, Holiday DATETIME);
CREATE TABLE wksource (wksourceid INTEGER PRIMARY KEY AUTOINCREMENT, Evthid INTEGER, wksrctypeid TEXT, wksordate DATETIME);
CREATE TABLE wksourcehistory (wksourceid INTEGER PRIMARY KEY AUTOINCREMENT, wksrctypeid TEXT, wksordate DATETIME);

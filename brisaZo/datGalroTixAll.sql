-- Schema of datGalroTixAll.MDB, the database brisaZo imports the collected log files into.
CREATE TABLE T_BASE (
    Serach_Date DATETIME, Computer_name VARCHAR(50),
    Memory_max DOUBLE, Memory_free DOUBLE, Memory_par DOUBLE,
    Pageing_size_max DOUBLE, Pageing_size_free DOUBLE, Pageing_size_par DOUBLE,
    CPU_par DOUBLE, DISK_par DOUBLE,
    Network_send_par DOUBLE, Network_received_par DOUBLE, Network_send_mb DOUBLE, Network_received_mb DOUBLE,
    OverCPUflg INTEGER, OverMemoryflg INTEGER, OverNWSendflg INTEGER, OverNWReceivedflg INTEGER, OverDiskIOflg INTEGER,
    OverDriveC_GBflg INTEGER, OverDriveC_Parflg INTEGER, OverDriveOther_GBflg INTEGER, OverDriveOther_Parflg INTEGER
);
CREATE TABLE T_DISK (
    Serach_Date DATETIME, Computer_name VARCHAR(50), drive_name VARCHAR(50),
    disk_max DOUBLE, disk_free DOUBLE, disk_par DOUBLE, OverDriveGBflg INTEGER, OverDriveParflg INTEGER
);
CREATE TABLE HIS_IMPORT_FILE (
    file_name VARCHAR(255), file_ymd VARCHAR(8), rec_count INTEGER,
    mk_date DATETIME, mk_computer VARCHAR(50), upd_date DATETIME, upd_computer VARCHAR(50)
);

-- Schema of datGalroTix.MDB (監視情報 is added by galroTix itself on its first run).
CREATE TABLE [監視データ基本] (
    computer_name VARCHAR(50), search_date DATETIME,
    memory_max DOUBLE, memory_free DOUBLE, memory_par DOUBLE,
    pageing_size_max DOUBLE, pageing_size_free DOUBLE, pageing_size_par DOUBLE,
    cpu_par DOUBLE, disk_par DOUBLE,
    network_send_par DOUBLE, network_received_par DOUBLE, network_send_mb DOUBLE, network_received_mb DOUBLE,
    ThresholdOverCPUnum INTEGER, ThresholdOverMemorynum INTEGER, ThresholdOverNWSendnum INTEGER,
    ThresholdOverNWReceivednum INTEGER, ThresholdOverDiskIOnum INTEGER,
    ThresholdOverDriveC_GBnum INTEGER, ThresholdOverDriveC_Parnum INTEGER,
    ThresholdOverDriveOther_GBnum INTEGER, ThresholdOverDriveOther_Parnum INTEGER,
    ThresholdOverCPUflg INTEGER, ThresholdOverMemoryflg INTEGER, ThresholdOverNWSendflg INTEGER,
    ThresholdOverNWReceivedflg INTEGER, ThresholdOverDiskIOflg INTEGER,
    ThresholdOverDriveC_GBflg INTEGER, ThresholdOverDriveC_Parflg INTEGER,
    ThresholdOverDriveOther_GBflg INTEGER, ThresholdOverDriveOther_Parflg INTEGER
);
CREATE TABLE [監視データディスク] (
    computer_name VARCHAR(50), search_date DATETIME, drive_name VARCHAR(50),
    disk_max DOUBLE, disk_free DOUBLE, disk_par DOUBLE,
    ThresholdOverDriveGBnum INTEGER, ThresholdOverDriveParnum INTEGER,
    ThresholdOverDriveGBflg INTEGER, ThresholdOverDriveParflg INTEGER
);
CREATE TABLE [監視データサービス] (
    computer_name VARCHAR(50), search_date DATETIME, service_name VARCHAR(255),
    stat_flg INTEGER, install_service_flg INTEGER
);
CREATE TABLE [送信履歴] (
    computer_name VARCHAR(50), send_date DATETIME, subject VARCHAR(255), 送信状況 VARCHAR(50),
    CPU文字 TEXT, MEMORY文字 TEXT, NWSEND文字 TEXT, NWRECEIVED文字 TEXT, DISKGB文字 TEXT, DISKPAR文字 TEXT
);

-- The sync service this device talks to (clsSyncConfig, Sync Config, frmSync: setting Sync_ServiceURL): the sync server
-- stand-in on this machine (README, Sync). Sign-in reads it for the key exchange and keys the RSA key file by it.
CALL SYNC_Config_Save('Sync_ServiceURL', 'http://127.0.0.1:8733/LanvalorSync/SyncService.svc');

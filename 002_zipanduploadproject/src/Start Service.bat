net start "Pulse Automated schedule FTP"

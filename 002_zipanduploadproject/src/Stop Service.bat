net stop "Pulse Automated schedule FTP"

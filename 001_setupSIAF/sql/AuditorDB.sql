-- AuditorDB: the audit log that the monitor shows (newest 50 lines).
create table logAuditor (
    id integer not null primary key,
    dtlog datetime not null,
    txlog nvarchar(4000) not null
);

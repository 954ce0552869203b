-- The import database named by the monitor's "b:" argument.
create table tabelas_geradas (
    nmTabela nvarchar(128) not null
);

-- One row per import in progress; the monitor's buttons set every row's status.
create table ctrlImportacao (
    idStatus char(1) not null,
    nmStatus nvarchar(50) not null
);

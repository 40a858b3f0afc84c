-- Stand-in seed of the office's MELA database (SQLite; tipi SQL Server, (-1) = (max))
create table users (id bigint not null primary key, userName varchar(50) not null, password varchar(50) not null);
insert into users values (1,'mario','mario1'),(2,'luigi','luigi2'),(3,'anna','anna3');
create table aziende (id bigint not null primary key, ragioneSociale varchar(100) not null);
insert into aziende values (1,'Alfa srl'),(2,'Beta spa'),(3,'Gamma snc');
create table users_aziende (id_users bigint not null, id_aziende bigint not null);
insert into users_aziende values (1,1),(1,2),(2,2),(2,3),(3,3);
create table offLineQuery (tabella varchar(100) not null primary key, queryDownload varchar(-1) not null, queryUpload varchar(-1) not null, ordine int not null, flgSync bit not null, uploadCod int not null);
insert into offLineQuery values
 ('aziendeOffLine','select * from aziendeOffLine where 1=0','select * from aziendeOffLine',1,0,0),
 ('_id','select * from _id','',2,0,0),
 ('clienti','select * from clienti where id_aziende in $lstIdAziende$','select * from clienti where dataMod > @dateDownload',3,0,0),
 ('MELA_DOC.dbo._doc','select * from MELA_DOC.dbo._doc','select * from MELA_DOC.dbo._doc',4,0,0);
create table aziendeOffLine (id bigint not null primary key, id_Aziende bigint not null, id_Users bigint not null, dateDownload datetime not null, pcDownload varchar(50) not null);
create table _id (id bigint not null, idMaxUsable bigint not null);
insert into _id values (1000,0);
create table clienti (id bigint not null primary key, id_aziende bigint not null, nome varchar(50) null, dataMod datetime null);
insert into clienti values (1,1,'Rossi','2024-01-10 09:00:00'),(2,1,'Bianchi','2024-01-11 09:00:00'),(3,2,'Verdi',null),(4,2,'Neri','2024-02-01 10:30:00'),(5,3,'Gialli','2024-03-05 08:00:00');
create table _doc (id bigint not null primary key, data varbinary(-1) not null);
insert into _doc values (1,X'25504446'),(2,X'504B0304');
create table versione (valore varchar(10) not null);
insert into versione values ('1');
create view vClienti as select id, id_aziende, nome from clienti;
create view vClientiAziende as select id_aziende, count(*) as n from vClienti group by id_aziende;

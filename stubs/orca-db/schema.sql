-- Stand-in (stub) for ORCA's PostgreSQL database, not ORCA itself: only the tables and
-- columns that the program reads, and a few sample rows (loaded by start.sh).

create table tbl_ptinf (ptid numeric(10) primary key, kananame varchar(100), name varchar(100), sex char(1), birthday char(8));
create table tbl_ptnum (ptid numeric(10) primary key, ptnum char(20));
-- 入院会計: srycdtotal 99999918 朝 / 99999919 昼 / 99999920 夕, day_N 0 無し / 1 食事 / 2 特食 / 3 流動
create table tbl_nyuinacct (ptid numeric(10), sryym char(6), sryka char(2), zaiskbkbn char(1), zaikaisu numeric(3), srycdtotal varchar(20),
  day_1 smallint default 0, day_2 smallint default 0, day_3 smallint default 0, day_4 smallint default 0, day_5 smallint default 0, day_6 smallint default 0, day_7 smallint default 0, day_8 smallint default 0, day_9 smallint default 0, day_10 smallint default 0, day_11 smallint default 0, day_12 smallint default 0, day_13 smallint default 0, day_14 smallint default 0, day_15 smallint default 0, day_16 smallint default 0, day_17 smallint default 0, day_18 smallint default 0, day_19 smallint default 0, day_20 smallint default 0, day_21 smallint default 0, day_22 smallint default 0, day_23 smallint default 0, day_24 smallint default 0, day_25 smallint default 0, day_26 smallint default 0, day_27 smallint default 0, day_28 smallint default 0, day_29 smallint default 0, day_30 smallint default 0, day_31 smallint default 0);
-- システム管理: kanricd 1005 診療科 (kbncd コード, kanritbl 名称)
create table tbl_syskanri (kanricd char(4), kbncd char(8), kanritbl varchar(500));

insert into tbl_syskanri values ('1005','01','内科'), ('1005','02','外科');

insert into tbl_ptinf values
(1,'ヤマダ タロウ','山田 太郎','1','19400101'),
(2,'サトウ ハナコ','佐藤 花子','2','19450505'),
(3,'スズキ イチロウ','鈴木 一郎','1','19501010'),
(4,'タナカ ジロウ','田中 次郎','1','19551111');

insert into tbl_ptnum values (1,'00001'), (2,'00012'), (3,'00103'), (4,'00024');

-- the last row (zaiskbkbn 1, zaikaisu 0) is one that the search leaves out
insert into tbl_nyuinacct (ptid,sryym,sryka,zaiskbkbn,zaikaisu,srycdtotal,day_1,day_2,day_3,day_4,day_5,day_6,day_7,day_8,day_9,day_10,day_11,day_12,day_13,day_14,day_15,day_16,day_17,day_18,day_19,day_20,day_21,day_22,day_23,day_24,day_25,day_26,day_27,day_28,day_29,day_30,day_31) values
(1,'202510','01','4',31,'99999918',1,1,1,1,1,1,1,1,1,1,2,2,2,2,2,1,1,1,1,1,1,1,1,1,1,3,3,3,3,3,0),
(1,'202510','01','4',31,'99999919',1,1,1,1,1,1,1,1,1,1,2,2,2,2,2,1,1,1,1,1,1,1,1,1,1,3,3,3,3,3,0),
(1,'202510','01','4',31,'99999920',1,1,1,1,1,1,1,1,1,1,2,2,2,2,2,1,1,1,1,1,1,1,1,1,1,0,0,0,0,0,0),
(1,'202511','01','4',10,'99999918',1,1,1,1,1,1,1,1,1,1,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0),
(1,'202511','01','4',10,'99999919',2,2,2,2,2,2,2,2,2,2,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0),
(1,'202511','01','4',10,'99999920',3,3,3,3,3,3,3,3,3,3,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0),
(2,'202511','01','4',20,'99999918',0,0,0,0,0,0,0,0,0,0,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,0),
(2,'202511','01','4',20,'99999919',0,0,0,0,0,0,0,0,0,0,1,1,1,1,1,1,1,1,1,1,2,2,2,2,2,2,2,2,2,2,0),
(2,'202511','01','4',20,'99999920',0,0,0,0,0,0,0,0,0,0,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,0),
(3,'202510','02','4',5,'99999918',1,1,1,1,1,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0),
(3,'202510','02','4',5,'99999919',1,1,1,1,1,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0),
(3,'202510','02','4',5,'99999920',1,1,1,1,1,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0),
(3,'202511','02','4',3,'99999918',0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,1,1,1,0),
(3,'202511','02','4',3,'99999919',0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,1,1,1,0),
(3,'202511','02','4',3,'99999920',0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,3,3,3,0),
(4,'202511','01','1',0,'99999918',1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,0);

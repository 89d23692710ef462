-- Stand-in for the clinic's ORCA database: only the tables and columns that the program reads,
-- with a few made-up patients (prescriptions from 2026-11-02 to 2026-11-06).
CREATE TABLE tbl_ptnum (hospnum smallint, ptid bigint, ptnum char(20));
CREATE TABLE tbl_ptinf (hospnum smallint, ptid bigint, name varchar(50), kananame varchar(50), sex char(1), birthday char(8));
CREATE TABLE tbl_jyurrk (hospnum smallint, ptid bigint, sryymd char(8), sryka char(2), nyugaikbn char(1),
                         srykbn2 char(2), srykbn3 char(2), srykbn4 char(2));
-- department master: kanricd 1005, kbncd = department code, kanritbl starts with the name
CREATE TABLE tbl_syskanri (hospnum smallint, kanricd char(4), kbncd char(8), kanritbl varchar(500));

INSERT INTO tbl_syskanri VALUES
 (1, '1005', '01', '内科      ナイカ'),
 (1, '1005', '13', '皮膚科    ヒフカ'),
 (1, '1005', '26', '眼科      ガンカ');

INSERT INTO tbl_ptnum VALUES
 (1, 1, '00001'), (1, 2, '00002'), (1, 3, '00003'), (1, 4, '00004'), (1, 5, '00005'), (1, 6, '00006');

INSERT INTO tbl_ptinf VALUES
 (1, 1, '山田 太郎', 'ヤマダ タロウ', '1', '19700101'),
 (1, 2, '佐藤 花子', 'サトウ ハナコ', '2', '19890107'),
 (1, 3, '鈴木 一郎', 'スズキ イチロウ', '1', '19890108'),
 (1, 4, '高橋 幸子', 'タカハシ サチコ', '2', '20190501'),
 (1, 5, '伊藤 健', 'イトウ ケン', '1', '19261225'),
 (1, 6, '渡辺 次郎', 'ワタナベ ジロウ', '1', '19550315');

INSERT INTO tbl_jyurrk VALUES
 (1, 1, '20261102', '01', '2', '01', '00', '00'),
 (1, 1, '20261102', '01', '2', '00', '01', '00'),
 (1, 1, '20261104', '13', '2', '00', '00', '01'),
 (1, 2, '20261102', '01', '2', '01', '00', '01'),
 (1, 2, '20261105', '26', '2', '00', '00', '01'),
 (1, 3, '20261103', '01', '1', '01', '01', '00'),
 (1, 3, '20261103', '01', '2', '00', '00', '01'),
 (1, 4, '20261103', '01', '1', '01', '00', '00'),
 (1, 5, '20261104', '13', '2', '00', '00', '01'),
 (1, 5, '20261106', '01', '2', '00', '00', '00'),
 (1, 6, '20261105', '26', '2', '01', '00', '00');

-- Schema of App_Data/jwgl.db (SQLite). Text columns use COLLATE RTRIM: comparisons ignore
-- trailing spaces, as the code expects (e.g. 学籍变动=' ' matches '').

CREATE TABLE JWGL_LOG (
    用户名 varchar(20) COLLATE RTRIM,
    密码 varchar(20) COLLATE RTRIM,
    使用权限 bit
);

-- 密码 holds PasswordHash(用户名, password) (Module1.vb); the operator's password is empty.
INSERT INTO JWGL_LOG (用户名, 密码, 使用权限) VALUES ('服务器系统操作员', 'EIIc35yoReexHukjg/Bz', 1);

CREATE TABLE SCHOOLNAME (
    学校代码 bigint,
    学校名称 varchar(50) COLLATE RTRIM,
    学校性质 varchar(20) COLLATE RTRIM,
    学校等级 varchar(20) COLLATE RTRIM,
    学校地址 varchar(100) COLLATE RTRIM,
    学校网址 varchar(100) COLLATE RTRIM,
    电子邮箱 varchar(50) COLLATE RTRIM
);

CREATE TABLE NEJ (
    年级 varchar(10) COLLATE RTRIM
);

CREATE TABLE PBJ (
    班级 varchar(4) COLLATE RTRIM
);

CREATE TABLE KIM (
    科目 varchar(10) COLLATE RTRIM
);

INSERT INTO KIM (科目) VALUES ('政治');
INSERT INTO KIM (科目) VALUES ('语文');
INSERT INTO KIM (科目) VALUES ('数学');
INSERT INTO KIM (科目) VALUES ('英语');
INSERT INTO KIM (科目) VALUES ('物理');
INSERT INTO KIM (科目) VALUES ('化学');
INSERT INTO KIM (科目) VALUES ('历史');
INSERT INTO KIM (科目) VALUES ('地理');
INSERT INTO KIM (科目) VALUES ('生物');
INSERT INTO KIM (科目) VALUES ('体育');
INSERT INTO KIM (科目) VALUES ('音乐');
INSERT INTO KIM (科目) VALUES ('美术');
INSERT INTO KIM (科目) VALUES ('劳技');
INSERT INTO KIM (科目) VALUES ('自然');
INSERT INTO KIM (科目) VALUES ('电脑');

CREATE TABLE BZN (
    学年度 varchar(10) COLLATE RTRIM,
    班别 varchar(14) COLLATE RTRIM,
    学期 varchar(10) COLLATE RTRIM,
    班主任 varchar(20) COLLATE RTRIM
);

CREATE TABLE HU (
    学号 varchar(10) COLLATE RTRIM,
    统编号 varchar(20) COLLATE RTRIM,
    姓名 varchar(20) COLLATE RTRIM,
    性别 varchar(2) COLLATE RTRIM,
    出生 varchar(20) COLLATE RTRIM,
    年龄 int,
    民族 varchar(10) COLLATE RTRIM,
    籍贯 varchar(50) COLLATE RTRIM,
    政治面貌 varchar(10) COLLATE RTRIM,
    班别 varchar(14) COLLATE RTRIM,
    入学时间 varchar(20) COLLATE RTRIM,
    入学方式 varchar(10) COLLATE RTRIM,
    户口所在地 varchar(20) COLLATE RTRIM,
    家长姓名 varchar(20) COLLATE RTRIM,
    家长职业 varchar(20) COLLATE RTRIM,
    家庭地址 varchar(100) COLLATE RTRIM,
    家庭详址 varchar(100) COLLATE RTRIM,
    电话 varchar(30) COLLATE RTRIM,
    学籍变动 varchar(2) COLLATE RTRIM,
    变动时间 varchar(20) COLLATE RTRIM,
    变动原因 varchar(20) COLLATE RTRIM,
    变动去向 varchar(50) COLLATE RTRIM
);

CREATE TABLE LJS (
    学号 varchar(10) COLLATE RTRIM,
    统编号 varchar(20) COLLATE RTRIM,
    姓名 varchar(20) COLLATE RTRIM,
    性别 varchar(2) COLLATE RTRIM,
    出生 varchar(20) COLLATE RTRIM,
    年龄 int,
    民族 varchar(10) COLLATE RTRIM,
    籍贯 varchar(50) COLLATE RTRIM,
    政治面貌 varchar(10) COLLATE RTRIM,
    班别 varchar(14) COLLATE RTRIM,
    入学时间 varchar(20) COLLATE RTRIM,
    入学方式 varchar(10) COLLATE RTRIM,
    户口所在地 varchar(20) COLLATE RTRIM,
    家长姓名 varchar(20) COLLATE RTRIM,
    家长职业 varchar(20) COLLATE RTRIM,
    家庭地址 varchar(100) COLLATE RTRIM,
    家庭详址 varchar(100) COLLATE RTRIM,
    电话 varchar(30) COLLATE RTRIM,
    学籍变动 varchar(2) COLLATE RTRIM,
    毕业类别 varchar(10) COLLATE RTRIM,
    届别 varchar(10) COLLATE RTRIM,
    毕业去向 varchar(20) COLLATE RTRIM,
    去向地方 varchar(50) COLLATE RTRIM
);

CREATE TABLE QS (
    学号 varchar(10) COLLATE RTRIM,
    姓名 varchar(20) COLLATE RTRIM,
    性别 varchar(2) COLLATE RTRIM,
    班别 varchar(14) COLLATE RTRIM,
    学年度 varchar(10) COLLATE RTRIM,
    学期 varchar(10) COLLATE RTRIM,
    考试类型 varchar(10) COLLATE RTRIM,
    科别 varchar(10) COLLATE RTRIM,
    班主任 varchar(20) COLLATE RTRIM,
    总分 float,
    均分 float,
    名次 int,
    加权分 float,
    级名 int,
    班名 int,
    政治 float,
    语文 float,
    数学 float,
    英语 float,
    物理 float,
    化学 float,
    历史 float,
    地理 float,
    生物 float,
    体育 float,
    音乐 float,
    美术 float,
    劳技 float,
    自然 float,
    电脑 float
);

CREATE TABLE LJS_QS (
    学号 varchar(10) COLLATE RTRIM,
    姓名 varchar(20) COLLATE RTRIM,
    性别 varchar(2) COLLATE RTRIM,
    班别 varchar(14) COLLATE RTRIM,
    学年度 varchar(10) COLLATE RTRIM,
    学期 varchar(10) COLLATE RTRIM,
    考试类型 varchar(10) COLLATE RTRIM,
    科别 varchar(10) COLLATE RTRIM,
    班主任 varchar(20) COLLATE RTRIM,
    总分 float,
    均分 float,
    名次 int,
    加权分 float,
    级名 int,
    班名 int,
    政治 float,
    语文 float,
    数学 float,
    英语 float,
    物理 float,
    化学 float,
    历史 float,
    地理 float,
    生物 float,
    体育 float,
    音乐 float,
    美术 float,
    劳技 float,
    自然 float,
    电脑 float
);

CREATE TABLE LYZJW (
    政治 float,
    政治合 float,
    政治优 float,
    语文 float,
    语文合 float,
    语文优 float,
    数学 float,
    数学合 float,
    数学优 float,
    英语 float,
    英语合 float,
    英语优 float,
    物理 float,
    物理合 float,
    物理优 float,
    化学 float,
    化学合 float,
    化学优 float,
    历史 float,
    历史合 float,
    历史优 float,
    地理 float,
    地理合 float,
    地理优 float,
    生物 float,
    生物合 float,
    生物优 float,
    体育 float,
    体育合 float,
    体育优 float,
    音乐 float,
    音乐合 float,
    音乐优 float,
    美术 float,
    美术合 float,
    美术优 float,
    劳技 float,
    劳技合 float,
    劳技优 float,
    自然 float,
    自然合 float,
    自然优 float,
    电脑 float,
    电脑合 float,
    电脑优 float
);

CREATE TABLE HU_PI (
    德育量化 float,
    请假 int,
    早退 int,
    旷课 int,
    迟到 int,
    班主任 varchar(20) COLLATE RTRIM,
    班任评语 varchar(1000) COLLATE RTRIM,
    德育考核 varchar(10) COLLATE RTRIM,
    学年度 varchar(10) COLLATE RTRIM,
    学期 varchar(10) COLLATE RTRIM,
    班别 varchar(14) COLLATE RTRIM,
    姓名 varchar(20) COLLATE RTRIM,
    学号 varchar(10) COLLATE RTRIM
);

CREATE TABLE PISF (
    类型 varchar(10) COLLATE RTRIM,
    词汇 varchar(200) COLLATE RTRIM
);

CREATE TABLE JLSF (
    学号 varchar(10) COLLATE RTRIM,
    姓名 varchar(20) COLLATE RTRIM,
    学年度 varchar(10) COLLATE RTRIM,
    学期 varchar(10) COLLATE RTRIM,
    班别 varchar(14) COLLATE RTRIM,
    日期 varchar(20) COLLATE RTRIM,
    记录 varchar(500) COLLATE RTRIM,
    奖罚 bit
);

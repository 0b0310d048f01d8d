-- Schema and seed of the CRM server stand-in, loaded afresh each time it starts.
create table crm_yh (id integer primary key, crm_qm text, crm_loginname text unique, crm_password text);
create table crm_zh (id integer primary key, crm_name text not null);
create table crm_lxr (id integer primary key,
  crm_surname text not null, crm_name text, crm_email text, crm_tel text, crm_hometel text, crm_mobile text,
  crm_othertel text, crm_birthday text, crm_fax text, crm_call text, crm_duty text, crm_section text,
  crm_country text, crm_city text, crm_state text, crm_street text, crm_postcode text,
  crm_othercountry text, crm_othercity text, crm_otherstate text, crm_oterstreet text, crm_postcode1 text,
  crm_description text, crm_origin text, crm_holder text, crm_sryid integer,
  crm_account text, crm_accountid integer, crm_zhushushangsi text, crm_zsssid integer,
  crm_qm text generated always as (coalesce(crm_surname, '') || coalesce(crm_name, '')));
create table crm_ga (id integer primary key, crm_origin text, crm_lxrid integer, crm_subject text not null,
  crm_name text, crm_description text, crm_holder text, crm_sryid integer);

-- Columns the add-in's search grids show (crm_ty 1), with their headings.
create table crm_searchlayout (id integer primary key, crm_ty integer, crm_table text, crm_showField text, crm_showname text);
insert into crm_searchlayout (crm_ty, crm_table, crm_showField, crm_showname) values
  (1, 'crm_lxr', 'crm_qm,crm_email,crm_tel,crm_account', '姓名,Email,电话,账户'),
  (1, 'crm_yh', 'crm_qm,crm_loginname', '姓名,登录名'),
  (1, 'crm_zh', 'crm_name', '账户名称');

-- Field layouts answered by describeSObject. editLocation is "RR,CC,N"; edit_visibility 1 and
-- view_visibility 0 is a hidden id field.
create table crm_layout (crm_table text, nameField text, label text, type text, ismust text,
  edit_visibility integer, view_visibility integer, editLocation text, areaName text, picklistValues text, showWidth text);
insert into crm_layout values
  ('crm_lxr', 'crm_surname', '姓', '文本', '1', 1, 1, '01,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_name', '名', '文本', '0', 1, 1, '02,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_call', '称呼', '文本', '0', 1, 1, '03,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_email', '电子邮件', '电子邮件', '0', 1, 1, '04,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_tel', '电话', '电话', '0', 1, 1, '05,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_hometel', '家庭电话', '电话', '0', 1, 1, '06,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_mobile', '手机', '电话', '0', 1, 1, '07,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_othertel', '其他电话', '电话', '0', 1, 1, '08,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_fax', '传真', '电话', '0', 1, 1, '09,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_birthday', '生日', '日期', '0', 1, 1, '10,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_duty', '职务', '文本', '0', 1, 1, '11,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_section', '部门', '文本', '0', 1, 1, '12,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_account', '账户', '自定义查找', '0', 1, 1, '13,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_zhushushangsi', '直属上司', '自定义查找', '0', 1, 1, '14,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_holder', '所有人', '自定义查找', '1', 1, 1, '15,01,1', '联系人信息', '', '2'),
  ('crm_lxr', 'crm_origin', '来源', '选项列表', '0', 1, 1, '16,01,1', '联系人信息', 'web,电话,展会', '2'),
  ('crm_lxr', 'crm_country', '国家', '文本', '0', 1, 1, '17,01,1', '地址信息', '', '2'),
  ('crm_lxr', 'crm_state', '省份', '文本', '0', 1, 1, '18,01,1', '地址信息', '', '2'),
  ('crm_lxr', 'crm_city', '城市', '文本', '0', 1, 1, '19,01,1', '地址信息', '', '2'),
  ('crm_lxr', 'crm_street', '街道', '文本', '0', 1, 1, '20,01,1', '地址信息', '', '2'),
  ('crm_lxr', 'crm_postcode', '邮编', '邮编', '0', 1, 1, '21,01,1', '地址信息', '', '2'),
  ('crm_lxr', 'crm_othercountry', '其他国家', '文本', '0', 1, 1, '22,01,1', '地址信息', '', '2'),
  ('crm_lxr', 'crm_otherstate', '其他省份', '文本', '0', 1, 1, '23,01,1', '地址信息', '', '2'),
  ('crm_lxr', 'crm_othercity', '其他城市', '文本', '0', 1, 1, '24,01,1', '地址信息', '', '2'),
  ('crm_lxr', 'crm_oterstreet', '其他街道', '文本', '0', 1, 1, '25,01,1', '地址信息', '', '2'),
  ('crm_lxr', 'crm_postcode1', '其他邮编', '邮编', '0', 1, 1, '26,01,1', '地址信息', '', '2'),
  ('crm_lxr', 'crm_description', '描述', '文本区', '0', 1, 1, '27,01,1', '描述信息', '', '4'),
  ('crm_lxr', 'crm_accountid', '账户ID', '文本', '0', 1, 0, '90,01,1', '', '', '2'),
  ('crm_lxr', 'crm_zsssid', '直属上司ID', '文本', '0', 1, 0, '91,01,1', '', '', '2'),
  ('crm_lxr', 'crm_sryid', '所有人ID', '文本', '0', 1, 0, '92,01,1', '', '', '2'),
  ('crm_ga', 'crm_subject', '主题', '文本', '1', 1, 1, '01,01,1', '客户反馈信息', '', '2'),
  ('crm_ga', 'crm_name', '联系人', '自定义查找', '0', 1, 1, '02,01,1', '客户反馈信息', '', '2'),
  ('crm_ga', 'crm_origin', '来源', '选项列表', '0', 1, 1, '03,01,1', '客户反馈信息', 'web,电话,展会', '2'),
  ('crm_ga', 'crm_holder', '所有人', '自定义查找', '1', 1, 1, '04,01,1', '客户反馈信息', '', '2'),
  ('crm_ga', 'crm_description', '描述', '文本区', '0', 1, 1, '05,01,1', '描述信息', '', '4'),
  ('crm_ga', 'crm_lxrid', '联系人ID', '文本', '0', 1, 0, '90,01,1', '', '', '2'),
  ('crm_ga', 'crm_sryid', '所有人ID', '文本', '0', 1, 0, '91,01,1', '', '', '2');

insert into crm_yh (crm_qm, crm_loginname, crm_password) values
  ('王经理', 'admin', 'admin123'), ('陈销售', 'chen', 'chen123');
insert into crm_zh (crm_name) values ('北京华光科技有限公司'), ('上海东方贸易公司');
insert into crm_lxr (crm_surname, crm_name, crm_email, crm_tel, crm_birthday, crm_duty, crm_origin,
  crm_holder, crm_sryid, crm_account, crm_accountid) values
  ('张', '伟', 'zhangwei@example.com', '010-88886666', '1975-03-12', '总经理', 'web', '王经理', 1, '北京华光科技有限公司', 1),
  ('刘', '洋', 'liuyang@example.com', '021-55557777', '1982-11-30', '采购', '电话', '陈销售', 2, '上海东方贸易公司', 2);

-- Tables of the Outstanding Quotations component and the modules it carries (ADLINK, ADGLLink),
-- with the columns their SQL names. Plain types that SQL Server and PostgreSQL both take.
-- The current year's tables carry an empty year tag (adyear.yeartag), so their names are plain.
create table adcomp (compcode varchar(10), compname varchar(100), compnameprint varchar(100));
create table adbranch (compcode varchar(10), brancode int, brandesc varchar(60));
create table adyear (yearid varchar(10), yeartag varchar(10));
create table aduser (userid varchar(20), username varchar(60), usertype varchar(1));
create table adsetup (brancode int, commcode varchar(20), rptlimitdays int);
create table admenu (moduleid varchar(10), menuid varchar(20), menulevel int, menudesc varchar(100),
  iconno int, submenu int, notshow int, dllname varchar(60), menutag varchar(20), formtype varchar(1),
  formname varchar(60), formpara varchar(20), iscancel int, shortcut int, productversion varchar(20));
create table aduserauth (userid varchar(20), menuid varchar(20), alowview int, alowadd int, alowedt int,
  alowdel int, alowprnt int, alowchck int, alowexport int, alowemail int);
create table glaccts (brancode int, acctcode varchar(20), acctdesc varchar(100));
create table icitemctrl (ctrlcode varchar(10), purccode varchar(20), salecode varchar(20),
  conscode varchar(20), commcode varchar(20));
create table icitems (itemcode varchar(20), itemdesc varchar(100), brandcode varchar(10),
  branddesc varchar(60), catedesc varchar(60), ctrlcode varchar(10));
create table glmast (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date,
  tobrancode int, fmbrancode int, corrcode varchar(20), prtyname varchar(100), refno varchar(30),
  reference varchar(60), spercode varchar(20), projcode int, squoteno varchar(20), iscancel int,
  cartcode varchar(20), cartamnt numeric(18,2), commcode2 varchar(20), commamnt2 numeric(18,2),
  plumbcode varchar(20), plumbchgs numeric(18,2), cardcode varchar(20), cardchgs numeric(18,2),
  adjcode varchar(20), adjamnt numeric(18,2), cashcode varchar(20), collcash numeric(18,2),
  cheqcode varchar(20), collcheq numeric(18,2), cardcd varchar(20), collcard numeric(18,2));
create table ictran (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date, tranno int,
  trantype varchar(20), itemcode varchar(20), qty numeric(18,2), rate numeric(18,2), amount numeric(18,2),
  discpct numeric(18,2), discamnt numeric(18,2), staxpct numeric(18,2), staxamnt numeric(18,2),
  netamnt numeric(18,2), costamnt numeric(18,2), amtbcomm2 numeric(18,2), commamnt numeric(18,2),
  drcrsign int, pctrcode int, pctrdesc varchar(60), iscancel int);
create table ictranaccts (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date,
  tranno int, trantype varchar(20), acctcode varchar(20), amount numeric(18,2), iscancel int);
create table hrtran (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date,
  empcode varchar(20), corrcode varchar(20), advamnt numeric(18,2), loanamnt numeric(18,2),
  netpay numeric(18,2), remarks varchar(100), bremarks varchar(100), cheqno varchar(20), iscancel int);
create table gltran (brancode int, vochtype varchar(10), vochno varchar(20), iscancel int);
create table gltranlink (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date,
  tranno int, dracctcode varchar(20), cracctcode varchar(20), dramount numeric(18,2),
  cramount numeric(18,2), drremarks varchar(200), crremarks varchar(200), drremarksm varchar(100),
  crremarksm varchar(100), refno varchar(30), ictranno int, itemcode varchar(20),
  itemdesc varchar(100), qty numeric(18,2), pctrcode int, pctrdesc varchar(60), iscancel int);

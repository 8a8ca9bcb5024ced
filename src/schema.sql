-- The tables and columns that the SQL of TELREREN names, in types that SQL Server and PostgreSQL
-- both take. Dates written by the code as 'yyyyMMdd hh:mm' text (entrdate, updtdate, cancdate)
-- are text; adposting.postdate is 'yyyyMMdd' text.
-- The codes that the lists choose by (sunitcode, locacode) are float, as the form sets them from Val.

create table adbranches (brancode int, branname varchar(60), iscancel int);

create table adposting (brancode int, postdate varchar(8));

create table glsalesunits (sunitcode float, sunitdesc varchar(60), sunitprefix varchar(5), sunitbrief varchar(20),
  address varchar(200), ntnno varchar(30), gstno varchar(30), srbno varchar(30), telno varchar(30), emailid varchar(60),
  mobileno varchar(30), city varchar(40), country varchar(40), iscancel int);

create table glsalepersons (acctcode varchar(20), acctdesc varchar(60), iscancel int);

create table icloca (locacode float, locadesc varchar(60), locaprefix varchar(5), iscancel int);

create table glacctgroup (acctgroup varchar(40));

create table glAcctType (accttype varchar(40));

create table glaccts (brancode int, acctcode varchar(20), acctdesc varchar(100), ctrldetl int, openamnt numeric(18,4),
  telno varchar(30), address varchar(200), strno varchar(30), ntnno varchar(30), srbno varchar(30), cnicno varchar(30),
  townname varchar(40), pcatecode int, iscancel int);

create table icitemctrl (ctrlcode int, salecode varchar(20), purccode varchar(20), conscode varchar(20));

create table icitems (itemcode int, itemdesc varchar(100), ctrlcode int, packsize numeric(18,4), pkngunit varchar(20),
  measunit varchar(20), staxpct numeric(18,4), saleprice numeric(18,4), inactive int, iscancel int);

create table icitemrate (itemcode int, pcatecode int, effedate date, batchrate numeric(18,4));

create table glmast (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date, vochseqno int,
  corrcode varchar(20), corrdesc varchar(100), prtyname varchar(100), telno varchar(30), acctcode varchar(20),
  amount numeric(18,4), invno varchar(20), refno varchar(30), refdate date, remarks varchar(200),
  remarksheading varchar(100), locacode int, locadesc varchar(60), locaprefix varchar(5), sunitcode int,
  sunitdesc varchar(60), sunitprefix varchar(5), spercode varchar(20), sperdesc varchar(60), cartcode varchar(20),
  cartamnt numeric(18,4), invdisca numeric(18,4), invdiscp numeric(18,4), salesamnt numeric(18,4), pctrcode varchar(20),
  tobrancode int, fmbrancode int, dcno varchar(30), vendpono varchar(30), sdcno varchar(30), shipterms varchar(60),
  shipmethod varchar(60), payterms varchar(60), deliverydate date, deliveryplace varchar(60), iscancel int,
  cancuser varchar(20), cancdate varchar(20), entruser varchar(20), entrdate varchar(20), updtuser varchar(20),
  updtdate varchar(20));

create table gltran (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date, tranno int,
  acctcode varchar(20), amount numeric(18,4), drcrtype varchar(1), drcrsign int, iscancel int);

create table gltranlink (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date, tranno int,
  dracctcode varchar(20), cracctcode varchar(20), dramount numeric(18,4), cramount numeric(18,4),
  drremarks varchar(200), crremarks varchar(200), drremarksm varchar(100), crremarksm varchar(100),
  refno varchar(30), pctrcode varchar(20), iscancel int);

create table ictran (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date, tranno int,
  trantype varchar(20), locacode int, itemcode int, itemdesc varchar(100), porno varchar(20), porqty numeric(18,4),
  qty numeric(18,4), qtyc numeric(18,4), qtyp numeric(18,4), rate numeric(18,4), amount numeric(18,4),
  discpct numeric(18,4), discamnt numeric(18,4), afterdiscrate numeric(18,4), afterdiscvalue numeric(18,4),
  staxpct numeric(18,4), staxamnt numeric(18,4), netamnt numeric(18,4), netrate numeric(18,4), netvalue numeric(18,4),
  invdiscp numeric(18,4), invdisca numeric(18,4), calccost int, costqty numeric(18,4), costrate numeric(18,4),
  costamnt numeric(18,4), stcktran int, drcrtype varchar(1), drcrsign int, drqty numeric(18,4),
  dramount numeric(18,4), crqty numeric(18,4), cramount numeric(18,4), itemremarks varchar(200),
  batchid varchar(30), iscancel int);

create table ictranaccts (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date, tranno int,
  trantype varchar(20), acctcode varchar(20), amount numeric(18,4), iscancel int);

create table icbatchmast (brancode int, vochtype varchar(10), vochno varchar(20), itemcode int, batchid varchar(30),
  batchqty numeric(18,4), batchrate numeric(18,4), iscancel int);

create table icbatchtran (brancode int, vochtype varchar(10), vochno varchar(20), vochdate date, tranno int,
  locacode int, itemcode int, batchid varchar(30), batchqty numeric(18,4), drcrsign int, iscancel int);

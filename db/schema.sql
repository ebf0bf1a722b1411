-- The tables that the OP bills transfer page reads and writes (PostgreSQL).
-- OP and IP bills share their tables: an IP bill carries ip_no, an OP bill the visit (vsc_slno) it was made under.

CREATE SEQUENCE slno_seq;

CREATE TABLE hospital (
    mh_code VARCHAR PRIMARY KEY,
    mhn_decimal INTEGER NOT NULL DEFAULT 2,
    mhc_phtaxcalcinpatientmode VARCHAR,
    mhc_niltxcode VARCHAR,
    mhc_ipmrpcalcbasedon VARCHAR,
    mhc_allowprofitrlessprate VARCHAR,
    mhc_gst VARCHAR
);

CREATE TABLE opparameter (
    opc_duealert VARCHAR
);

CREATE TABLE salutation (
    sa_code VARCHAR PRIMARY KEY,
    sac_alias VARCHAR
);

CREATE TABLE patient (
    pt_no VARCHAR PRIMARY KEY,
    sa_code VARCHAR,
    ptc_ptname VARCHAR,
    ptc_sex VARCHAR,
    ptd_dob DATE
);

CREATE TABLE deathregister (
    pt_no VARCHAR
);

CREATE TABLE blockedpatient (
    pt_no VARCHAR,
    reason VARCHAR,
    ptc_stop VARCHAR
);

CREATE TABLE admission (
    ip_no VARCHAR PRIMARY KEY,
    pt_no VARCHAR,
    ipd_date TIMESTAMP,
    ipd_disdate TIMESTAMP,
    bd_code VARCHAR,
    bdc_no VARCHAR,
    sc_code VARCHAR,
    rc_code VARCHAR,
    ins_slno VARCHAR,
    ipc_taxreq VARCHAR
);

CREATE TABLE patinsurance (
    ins_slno VARCHAR,
    sc_code VARCHAR,
    mh_code VARCHAR,
    ip_coperbasedon VARCHAR
);

CREATE TABLE opvisit (
    vsc_slno VARCHAR PRIMARY KEY,
    pt_no VARCHAR,
    vsd_date TIMESTAMP,
    ins_slno VARCHAR
);

CREATE TABLE request (
    rq_slno VARCHAR PRIMARY KEY,
    vsc_slno VARCHAR,
    ip_no VARCHAR
);

CREATE TABLE labbill (
    pt_no VARCHAR,
    sa_code VARCHAR,
    ptc_name VARCHAR,
    bmn_disamt NUMERIC(14,2) DEFAULT 0,
    ou_code VARCHAR,
    bmd_date TIMESTAMP,
    bm_no VARCHAR,
    bmc_slno VARCHAR PRIMARY KEY,
    bmn_groamt NUMERIC(14,2) DEFAULT 0,
    bmn_netamt NUMERIC(14,2) DEFAULT 0,
    bmn_cancel VARCHAR,
    us_code VARCHAR,
    ip_no VARCHAR,
    bmc_finyear VARCHAR,
    bmd_candate TIMESTAMP,
    dmc_slno VARCHAR,
    bmc_cashtype VARCHAR,
    bmc_name VARCHAR,
    bmc_accno VARCHAR,
    bmd_chqdate TIMESTAMP,
    bmc_no VARCHAR,
    bmn_advamount NUMERIC(14,2) DEFAULT 0,
    bmn_refundop NUMERIC(14,2) DEFAULT 0,
    rpn_totcopayment NUMERIC(14,2) DEFAULT 0,
    rpn_ptpayable NUMERIC(14,2) DEFAULT 0,
    ins_slno VARCHAR,
    sc_code VARCHAR,
    bmn_round NUMERIC(14,2) DEFAULT 0,
    bmn_collected NUMERIC(14,2) DEFAULT 0,
    sc_applicable VARCHAR,
    bmd_eddate TIMESTAMP,
    bmn_credit NUMERIC(14,2) DEFAULT 0,
    bmc_transfer VARCHAR,
    bmc_ipop VARCHAR,
    bd_no VARCHAR,
    rc_code VARCHAR,
    cu_code VARCHAR,
    do_code VARCHAR,
    ptn_yearage INTEGER DEFAULT 0,
    ptn_monthage INTEGER DEFAULT 0,
    ptn_dayage INTEGER DEFAULT 0,
    bmc_docode VARCHAR,
    pk_code VARCHAR,
    ptc_sex VARCHAR,
    bmn_adjpaid NUMERIC(14,2) DEFAULT 0,
    bmn_adjrecv NUMERIC(14,2) DEFAULT 0,
    bmn_balance NUMERIC(14,2) DEFAULT 0,
    bmn_outstand NUMERIC(14,2) DEFAULT 0,
    bmc_patient VARCHAR,
    bmn_outnetamt NUMERIC(14,2) DEFAULT 0,
    rh_code VARCHAR,
    co_code VARCHAR,
    pr_code VARCHAR,
    cn_code VARCHAR,
    bmc_canuscode VARCHAR,
    bmc_westbill VARCHAR,
    bmc_remarks VARCHAR,
    bmn_outcoll NUMERIC(14,2) DEFAULT 0,
    bmc_collprint VARCHAR,
    bmn_cash NUMERIC(14,2) DEFAULT 0,
    bmn_cheque NUMERIC(14,2) DEFAULT 0,
    bmn_card NUMERIC(14,2) DEFAULT 0,
    bmc_chqno VARCHAR,
    bmd_expdate TIMESTAMP,
    bmc_cardno VARCHAR,
    bmc_cardname VARCHAR,
    bmc_sampleno VARCHAR,
    bmc_convslno VARCHAR,
    bmc_ptcode VARCHAR,
    bmc_machine VARCHAR,
    bmc_osuser VARCHAR,
    bmc_module VARCHAR,
    mh_code VARCHAR,
    bmc_nationality VARCHAR,
    bmc_inhouse VARCHAR,
    bmc_mobileno VARCHAR,
    bmn_tottax NUMERIC(14,2) DEFAULT 0,
    bmc_taxonnet VARCHAR,
    vsc_slno VARCHAR
);

CREATE TABLE labbilldetl (
    pd_code VARCHAR,
    pdn_qty NUMERIC(14,2) DEFAULT 0,
    pdn_rate NUMERIC(14,2) DEFAULT 0,
    bdn_refundop NUMERIC(14,2) DEFAULT 0,
    rpc_scheme VARCHAR,
    bmc_cnt VARCHAR,
    bdn_refund NUMERIC(14,2) DEFAULT 0,
    rpn_copaymentper NUMERIC(14,2) DEFAULT 0,
    bmn_disper NUMERIC(14,2) DEFAULT 0,
    lb_code VARCHAR,
    da_code VARCHAR,
    dc_code VARCHAR,
    bmc_coll VARCHAR,
    bmc_scoll VARCHAR,
    bdn_actual NUMERIC(14,2) DEFAULT 0,
    bdn_refundamt NUMERIC(14,2) DEFAULT 0,
    bmd_coll TIMESTAMP,
    bmc_do_code VARCHAR,
    bmn_netamt NUMERIC(14,2) DEFAULT 0,
    bmn_disamt NUMERIC(14,2) DEFAULT 0,
    bmc_patient VARCHAR,
    bmc_cancel VARCHAR,
    rpn_totcopayment NUMERIC(14,2) DEFAULT 0,
    bmc_slno VARCHAR,
    bmc_cacr VARCHAR,
    pk_code VARCHAR,
    bdc_taxcode VARCHAR,
    bdn_taxper NUMERIC(14,2) DEFAULT 0,
    bdn_tottax NUMERIC(14,2) DEFAULT 0,
    bdn_taxsplitper NUMERIC(14,2) DEFAULT 0
);

CREATE TABLE phbill (
    bmc_cacr VARCHAR,
    bmc_ipop VARCHAR,
    pt_no VARCHAR,
    sa_code VARCHAR,
    hoc_ptname VARCHAR,
    do_code VARCHAR,
    cu_code VARCHAR,
    bmn_disper NUMERIC(14,2) DEFAULT 0,
    ou_code VARCHAR,
    bd_code VARCHAR,
    bmd_date TIMESTAMP,
    bm_no VARCHAR,
    bmc_slno VARCHAR PRIMARY KEY,
    pc_cntrcode VARCHAR,
    bmn_gramt NUMERIC(14,2) DEFAULT 0,
    bmn_netamt NUMERIC(14,2) DEFAULT 0,
    bmc_cancel VARCHAR,
    bmc_close VARCHAR,
    bmn_collected NUMERIC(14,2) DEFAULT 0,
    bmn_balance NUMERIC(14,2) DEFAULT 0,
    bmn_adjpaid NUMERIC(14,2) DEFAULT 0,
    bmn_adjrecv NUMERIC(14,2) DEFAULT 0,
    us_code VARCHAR,
    bmn_disamt NUMERIC(14,2) DEFAULT 0,
    bmc_patient VARCHAR,
    bmn_outstand NUMERIC(14,2) DEFAULT 0,
    ip_no VARCHAR,
    bmc_finyear VARCHAR,
    mrc_slno VARCHAR,
    bmd_candate TIMESTAMP,
    dmc_slno VARCHAR,
    da_code VARCHAR,
    bmc_cashtype VARCHAR,
    bmc_name VARCHAR,
    bmc_accno VARCHAR,
    bmd_chqdate TIMESTAMP,
    bmc_no VARCHAR,
    bmn_advamount NUMERIC(14,2) DEFAULT 0,
    bmn_mretamtop NUMERIC(14,2) DEFAULT 0,
    ins_slno VARCHAR,
    sc_code VARCHAR,
    rpn_ptpayable NUMERIC(14,2) DEFAULT 0,
    rpn_finalptpayable NUMERIC(14,2) DEFAULT 0,
    bmn_credit NUMERIC(14,2) DEFAULT 0,
    rpn_totcopayment NUMERIC(14,2) DEFAULT 0,
    bmd_eddate TIMESTAMP,
    bmc_transfer VARCHAR,
    bmc_convslno VARCHAR,
    mh_code VARCHAR,
    bmc_machine VARCHAR,
    bmc_osuser VARCHAR,
    bmc_module VARCHAR,
    ptc_sex VARCHAR,
    bmc_nationality VARCHAR,
    bmc_ptcode VARCHAR,
    bmc_mobileno VARCHAR,
    vsc_slno VARCHAR
);

CREATE TABLE phbilldetl (
    bmc_slno VARCHAR,
    tx_code VARCHAR,
    txn_salper NUMERIC(14,2) DEFAULT 0,
    pbc_acttxcode VARCHAR,
    bmn_saletax NUMERIC(14,2) DEFAULT 0,
    bdn_cgstper NUMERIC(14,2) DEFAULT 0,
    bdn_sgstper NUMERIC(14,2) DEFAULT 0,
    itn_mrp NUMERIC(14,2) DEFAULT 0,
    bdc_cancel VARCHAR,
    itc_doctype VARCHAR,
    it_code VARCHAR,
    itc_slno VARCHAR,
    itc_docno VARCHAR,
    itc_batchno VARCHAR,
    bdn_qty INTEGER DEFAULT 0,
    bdn_loose INTEGER DEFAULT 0,
    itd_expdate TIMESTAMP,
    itd_docdt TIMESTAMP,
    itn_prate NUMERIC(14,2) DEFAULT 0,
    itn_strip INTEGER DEFAULT 0,
    su_code VARCHAR,
    itn_pack INTEGER DEFAULT 0,
    mcc_stockable VARCHAR,
    mcc_batchrqd VARCHAR,
    bdn_amount NUMERIC(14,2) DEFAULT 0,
    bdn_qoh INTEGER DEFAULT 0,
    bdn_lqoh INTEGER DEFAULT 0,
    itc_purtype VARCHAR,
    itc_mrptype VARCHAR,
    bdn_retqty INTEGER DEFAULT 0,
    bdn_retlos INTEGER DEFAULT 0,
    itn_actmrp NUMERIC(14,2) DEFAULT 0,
    bdn_slno VARCHAR,
    itn_originalmrp NUMERIC(14,2) DEFAULT 0,
    rpn_copaymentper NUMERIC(14,2) DEFAULT 0,
    rpn_copayment NUMERIC(14,2) DEFAULT 0,
    rpc_scheme VARCHAR,
    bmn_disamt NUMERIC(14,2) DEFAULT 0,
    bmn_disper NUMERIC(14,2) DEFAULT 0,
    bdc_taxonnet VARCHAR,
    itn_breakqty INTEGER DEFAULT 0,
    itc_breakable VARCHAR,
    bdc_saletype VARCHAR,
    pbn_cessper NUMERIC(14,2) DEFAULT 0
);

CREATE TABLE ipadvance (
    arn_amount NUMERIC(14,2) DEFAULT 0,
    arc_crcode VARCHAR,
    advtype VARCHAR,
    cheqno VARCHAR,
    cheqdate TIMESTAMP,
    bank VARCHAR,
    chqref VARCHAR,
    advdescription VARCHAR,
    advno VARCHAR,
    finyear VARCHAR,
    ipno VARCHAR,
    advdate TIMESTAMP,
    advrefund NUMERIC(14,2) DEFAULT 0,
    slno VARCHAR,
    arc_cancel VARCHAR,
    us_code VARCHAR,
    arc_disbillonly VARCHAR,
    arn_exrate NUMERIC(14,2) DEFAULT 0,
    arc_ent VARCHAR,
    cn_code VARCHAR,
    arc_transfer VARCHAR,
    mh_code VARCHAR,
    balance NUMERIC(14,2) DEFAULT 0,
    arn_cash NUMERIC(14,2) DEFAULT 0,
    arn_cheque NUMERIC(14,2) DEFAULT 0,
    arn_card NUMERIC(14,2) DEFAULT 0,
    opc_cardno VARCHAR,
    opc_cardname VARCHAR,
    opc_cardappcode VARCHAR,
    opd_expdate VARCHAR,
    sw_code VARCHAR,
    bkc_code VARCHAR
);

CREATE TABLE opadvance (
    ar_slno VARCHAR PRIMARY KEY,
    pt_no VARCHAR,
    ar_no VARCHAR,
    arc_finyear VARCHAR,
    ard_date TIMESTAMP,
    arn_amount NUMERIC(14,2) DEFAULT 0,
    arn_refund NUMERIC(14,2) DEFAULT 0,
    arc_type VARCHAR,
    arc_chequno VARCHAR,
    arc_cheqdate TIMESTAMP,
    arc_bank VARCHAR,
    arc_description VARCHAR,
    arc_ent VARCHAR,
    arc_cancel VARCHAR,
    arc_transfer VARCHAR,
    arn_cash NUMERIC(14,2) DEFAULT 0,
    arn_cheque NUMERIC(14,2) DEFAULT 0,
    arn_card NUMERIC(14,2) DEFAULT 0,
    arc_ref VARCHAR,
    opc_cardno VARCHAR,
    opc_cardname VARCHAR,
    opc_cardappcode VARCHAR,
    opd_expdate TIMESTAMP,
    sw_code VARCHAR,
    bkc_code VARCHAR
);

CREATE TABLE receipt (
    rpc_slno VARCHAR PRIMARY KEY,
    pt_no VARCHAR,
    vsc_slno VARCHAR,
    rpd_date TIMESTAMP,
    do_code VARCHAR,
    rpn_amount NUMERIC(14,2) DEFAULT 0,
    rpc_cancel VARCHAR,
    rpc_transfer VARCHAR,
    ip_no VARCHAR,
    rc_code VARCHAR,
    bd_code VARCHAR
);

CREATE TABLE receiptdetl (
    rpc_slno VARCHAR,
    pd_code VARCHAR,
    rdn_amount NUMERIC(14,2) DEFAULT 0
);

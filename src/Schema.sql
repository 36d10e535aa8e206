-- Admission requisitions of the casualty department; applied on every start, so it creates only what is missing.
CREATE TABLE IF NOT EXISTS admission_requisition (
    vrq_slno serial PRIMARY KEY,
    vrq_hocode text NOT NULL,
    vrd_date timestamp NOT NULL DEFAULT now(),
    pt_no text NOT NULL,
    sac_alias text,
    ptc_ptname text,
    refferedto text,
    refferedby text,
    vrd_visitdate timestamp,
    vrc_remarks text,
    vsc_type text NOT NULL DEFAULT '',
    vrc_close char(1) NOT NULL DEFAULT 'N',
    vrc_closeduscode text,
    vrc_closeddate timestamp
);

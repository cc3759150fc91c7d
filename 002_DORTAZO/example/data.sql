-- The example's user and the rights of its role on its screen.
INSERT INTO MUSR (USR_ID_CD, USR_ID_NM, ROL_ID_KBN) VALUES ('EXAMPLE', 'サンプル利用者', 'R1');
INSERT INTO SMNU (ROL_ID_KBN, PRG_ID_CD, UPD_CTL_FLG, REF_CTL_FLG) VALUES ('R1', 'EXAMPLE', '1', '1');

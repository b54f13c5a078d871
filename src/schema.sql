create table Gdrive_info(gi_id integer, gi_path, gi_uri, gi_status, gi_progress, gi_starttime, gi_endtime);
create table Gdrive_dtl(gd_name, gd_email, gd_pic, gd_BytesTotal, gd_BytesUsed);
create table med_shop_mast(msm_customerid);

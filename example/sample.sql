-- Sample data: two corps (one queued for the sending service, one sending directly), their
-- agents, groups and users, the host's master data and users, a sales order and its schemes.
Insert Into t_weixin(FAppID,FWeiXinID,FType,FIndex,FSenderAgent,FBoundClass) Values('wxcorpa','总部企业号',1,1,'service','1'),('wxcorpb','分公司企业号',1,2,'direct','');
Insert Into t_weixin_agent(FAppID,FAgentID,FAgentName,FIndex) Values('wxcorpa',1,'审批助手',1),('wxcorpa',2,'通知公告',2),('wxcorpb',1000001,'销售助手',1),('wxcorpb',1000002,'库存提醒',2);
Insert Into t_weixin_usergroup(FAppID,FGroupID,FGroupName,FParentID,FIndex) Values('wxcorpa',1,'总部',0,1),('wxcorpa',2,'销售部',1,1),('wxcorpa',3,'财务部',1,2),('wxcorpa',4,'华东销售组',2,3),('wxcorpa',5,'华南销售组',2,4),('wxcorpb',1,'分公司',0,1),('wxcorpb',2,'业务部',1,1),('wxcorpb',6,'仓储组',2,1);
Insert Into t_weixin_qyusers(FAppID,FUserID,FName,FMobile,FPosition,FDepartmentID,FBoundERPItemID) Values('wxcorpa','zhangsan','张三','13800000001','销售经理','|2|4|',1001),('wxcorpa','lisi','李四','13800000002','销售员','|5|',1002),('wxcorpa','wangwu','王五','13800000003','会计','|3|',0),('wxcorpa','zhaoliu','赵六','13800000004','销售员','|4|',1003),('wxcorpb','chenqi','陈七','13800000005','业务员','|2|',0),('wxcorpb','zhouba','周八','13800000006','仓管','|6|',0);
Insert Into t_itemclass(FItemClassID,FName) Values(1,'职员'),(2,'客户');
Insert Into t_item(FItemID,FItemClassID,FNumber,FName,FParentID,FDetail,FNodeKey) Values(100,1,'01','销售部门',0,0,'001'),(101,1,'01.01','华东组',100,0,'001.001'),(102,1,'02','财务部门',0,0,'002'),(1001,1,'01.01.001','张三',101,1,'001.001.001'),(1002,1,'01.002','李四',100,1,'001.002'),(1003,1,'01.01.002','赵六',101,1,'001.001.002'),(1004,1,'02.001','钱九',102,1,'002.001'),(2001,2,'C001','华为',0,1,'');
Insert Into t_User(FID,FName,FEmpID) Values(12,'张三',1001),(13,'李四',1002);
Insert Into t_OA_ReferOrg(FQueryType,FQueryID,FBillID,FIndex,FCode,FName) Values(1,'SO',1,1,'D01','销售部'),(1,'SO',1,2,'D02','财务部');
Create Table t_SaleOrder(FBillID int Primary Key, FBillNo varchar(50) Not Null, FDate varchar(10) Not Null, FCustomer varchar(100) Not Null, FEmpID int Not Null, FAmount decimal Not Null, FCheck1 bit Not Null Default 0, FCheck2 bit Not Null Default 0);
Create Table t_SaleOrderEntry(FBillID int Not Null, FEntryID int Not Null, FItemName varchar(100) Not Null, FQty decimal Not Null, FPrice decimal Not Null);
Insert Into t_SaleOrder(FBillID,FBillNo,FDate,FCustomer,FEmpID,FAmount) Values(1,'SO-0001','2026-12-01','华为',1001,110);
Insert Into t_SaleOrderEntry(FBillID,FEntryID,FItemName,FQty,FPrice) Values(1,1,'螺丝',100,0.5),(1,2,'螺母',200,0.3);
Insert Into t_WeiXin_Scheme(FSchemeID,FSchemeName,FDataID,FCreateWhen,FCommandName,FIndex,FReplyProc,FAppID,FAgentID,FReceiveWXUserID,FReceiveName,FReceiveCorp,FContent) Values
('S01','保存通知','SO','Save','',1,0,'wxcorpa',2,'zhangsan,party:2,tag:1,@all','','','订单[FBillNo]已保存：客户[FCustomer]，明细[Entry.FItemName+×+FQty]，首行[Entry.1.FItemName]，日期[@date]，[备注]'),
('S02','一审通过','SO','Check1','',1,0,'wxcorpa',1,'select FUserID from t_weixin_qyusers where FAppID=''wxcorpa'' and FBoundERPItemID=[FEmpID]','select FName from t_weixin_qyusers where FAppID=''wxcorpa'' and FBoundERPItemID=[FEmpID]','[FCustomer]','订单[FBillNo]已通过一审'),
('S03','一审退回','SO','Return1','',1,0,'wxcorpa',1,'select FUserID from t_weixin_qyusers where FAppID=''wxcorpa'' and FBoundERPItemID=[FEmpID]','','','订单[FBillNo]一审被退回'),
('S04','反审核','SO','UnCheck1','',1,0,'wxcorpa',1,'select FBoundERPItemID,FUserID from t_weixin_qyusers where FAppID=''wxcorpa'' and FBoundERPItemID>0 order by FBoundERPItemID','select FItemID,FName from t_item where FItemClassID=1','select i.FItemID,g.FName from t_item i inner join t_item g on i.FParentID=g.FItemID','订单[FBillNo]已反审核'),
('S05','催办','SO','CommandClick','催办',1,1,'wxcorpa',1,'lisi','李四','','请尽快处理订单[FBillNo]，回复1同意'),
('S06','终审通知','SO','Check2','',1,0,'wxcorpb',1000001,'chenqi','陈七','','订单[FBillNo]已终审，金额[FAmount]'),
('O01','审批通过','SO','OAExamineFinal','',1,0,'wxcorpa',1,'select FUserID from t_weixin_qyusers where FAppID=''wxcorpa'' and FBoundERPItemID=@OA_ReceiveEmpID','','','您提交的订单[FBillNo]已审批通过'),
('O02','审批退回','SO','OAExamineReturn','',1,0,'wxcorpa',1,'select FUserID from t_weixin_qyusers where FAppID=''wxcorpa'' and FBoundERPItemID=@OA_ReceiveEmpID','','','您提交的订单[FBillNo]被退回'),
('O03','待审批','SO','OASubmit','部门经理审批',1,1,'wxcorpa',1,'select FUserID from t_weixin_qyusers where FAppID=''wxcorpa'' and FBoundERPItemID=@OA_ReceiveEmpID','','','订单[FBillNo]待您审批，请回复参照[]');
Insert Into t_WeiXin_ReplyWait(FAppID,FAgentID,FSchemeID,FWXUserID) Values('wxcorpa',1,'S05','lisi'),('wxcorpa',1,'O03','zhangsan');

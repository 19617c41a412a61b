CREATE TABLE tybj (ID INTEGER PRIMARY KEY, 商品编号 TEXT, 商品名称 TEXT, 规格型号 TEXT, 品牌 TEXT, 产地 TEXT, 单位 TEXT, 包装 TEXT, 单价 TEXT, 数量 TEXT, 交货期 TEXT, 付款方式 TEXT, 备注 TEXT, 图片 TEXT);

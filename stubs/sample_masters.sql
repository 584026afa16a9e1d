-- Sample masters for the start command (company 1), loaded once by stubs/pg.sh.
INSERT INTO SYSTM  VALUES (1, 'サンプル商事', 0, 10);
INSERT INTO TENPO  VALUES (1, 1, '本店'), (1, 2, '駅前店'), (1, 3, '郊外店');
INSERT INTO REGMF  VALUES (1, 1, 1, 'レジ1'), (1, 1, 901, '取込レジ'), (1, 2, 901, '取込レジ');
INSERT INTO TANTO  VALUES (1, 1, '山田 太郎', 1, 0), (1, 2, '佐藤 花子', 9, 1234);
INSERT INTO BUMON  VALUES (1, 10, '食品', 1, 1), (1, 20, '日用品', 1, 1);
INSERT INTO SIIRE  VALUES (1, 12, '東京食品'), (1, 13, '大阪物産');
INSERT INTO MAKER  VALUES (1, 100, 'サンプル製菓');
INSERT INTO CLASS  VALUES (1, 1, '定番');
INSERT INTO TAXMF  VALUES (1, 1, 20191001, 8, 10);
INSERT INTO SNAME  VALUES (1, 999, 40, '商品登録店舗固定', 0);
INSERT INTO MIXMT  VALUES (1, 1, 1, 'まとめ売り');
INSERT INTO KMF    VALUES (1, 1001, 0, '一般客');
-- EOS code = supplier * 1000 + number; each names a product (JAN) of the store.
INSERT INTO EOSCD  VALUES (1, 1, 12, 12001, 4901234567894), (1, 1, 12, 12002, 4901234567900),
                          (1, 1, 13, 13001, 4900000000001);
INSERT INTO SYOHN  VALUES (1, 1, 4901234567894, 'せんべい', 10, 100, 12, 80, 88, 0, 0),
                          (1, 1, 4901234567900, 'おかき', 10, 100, 12, 120, 132, 0, 0),
                          (1, 1, 4900000000001, '米菓詰合せ', 10, 100, 13, 300, 330, 1, 0);
INSERT INTO SETMF  VALUES (1, 1, 4900000000001, 1, 4901234567894, 1, 100, 108, 80, 88),
                          (1, 1, 4900000000001, 2, 4901234567900, 2, 150, 162, 120, 132);

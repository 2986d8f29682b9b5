-- The sale on every till (issue 15): objects and rows of the sale, the cash movements and the
-- cash closing, loaded after schema.sql and seed.sql.

-- The resale's CNPJ (11.444.777/0001-61), ciphered with the program's Cryptografia.clsCrypto as
-- frm_Principal.VerificaListaDirect reads it.
UPDATE TBL_CONFIGURACOES_PERSONALIZACAO SET CD_REVENDA_MIVORIO = 'XFMNS5rFc8kwfkJL6pivGA==' WHERE CD_ID = 1;

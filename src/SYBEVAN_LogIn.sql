-- Schema of the SYBEVAN_LogIn module for PostgreSQL. Safe to run again.
CREATE TABLE IF NOT EXISTS public.SYBEVAN_LogIn (
    ItemId serial PRIMARY KEY,
    ModuleId integer NOT NULL,
    Content text,
    CreatedByUser integer,
    CreatedDate timestamp NOT NULL DEFAULT now()
);

CREATE OR REPLACE FUNCTION public.SYBEVAN_GetSYBEVAN_LogIns(pModuleId integer)
RETURNS SETOF public.SYBEVAN_LogIn LANGUAGE sql AS $$
    SELECT * FROM public.SYBEVAN_LogIn WHERE ModuleId = pModuleId ORDER BY ItemId
$$;

CREATE OR REPLACE FUNCTION public.SYBEVAN_GetSYBEVAN_LogIn(pModuleId integer, pItemId integer)
RETURNS SETOF public.SYBEVAN_LogIn LANGUAGE sql AS $$
    SELECT * FROM public.SYBEVAN_LogIn WHERE ModuleId = pModuleId AND ItemId = pItemId
$$;

CREATE OR REPLACE FUNCTION public.SYBEVAN_AddSYBEVAN_LogIn(pModuleId integer, pContent text, pUserId integer)
RETURNS void LANGUAGE sql AS $$
    INSERT INTO public.SYBEVAN_LogIn (ModuleId, Content, CreatedByUser) VALUES (pModuleId, pContent, pUserId)
$$;

CREATE OR REPLACE FUNCTION public.SYBEVAN_UpdateSYBEVAN_LogIn(pModuleId integer, pItemId integer, pContent text, pUserId integer)
RETURNS void LANGUAGE sql AS $$
    UPDATE public.SYBEVAN_LogIn SET Content = pContent, CreatedByUser = pUserId, CreatedDate = now()
    WHERE ModuleId = pModuleId AND ItemId = pItemId
$$;

CREATE OR REPLACE FUNCTION public.SYBEVAN_DeleteSYBEVAN_LogIn(pModuleId integer, pItemId integer)
RETURNS void LANGUAGE sql AS $$
    DELETE FROM public.SYBEVAN_LogIn WHERE ModuleId = pModuleId AND ItemId = pItemId
$$;

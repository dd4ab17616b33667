' Replacement for SubSonic 2 (query builder and ActiveRecord), over Npgsql.
